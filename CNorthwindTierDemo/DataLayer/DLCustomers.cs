/*
 * Builds parameterized OLE DB commands for a Jet database: select one, list, insert, update and
 * delete customers, and list a customer's order IDs. The matching reader, DataSet and record
 * methods pass those commands to DataManager. No Get...Command method opens a connection; each
 * creates a fresh connection from the constant connection string and returns a command bound to
 * it. GetExportDataset combines these: it gathers the rows of the given customers, collects their
 * orders through GetOrdersDataset and DLOrders, and links the two tables with a nested relation.
 */
namespace CNorthwindTierDemo.DataLayer
{
	using System.Data;
	using System.Data.OleDb;
	using Csla.Data;
	using FenteDor.Services;
	
	public class DLCustomers
	{
		/// <summary>
		/// Returns the same fixed Jet provider string on every call. Every command in this class
		/// gets a new connection built from it, so the database location is set only here.
		/// </summary>
		public static string GetConnectionString() 
		{
			const string connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\\Northwind.mdb;";
			return connectionString;
		} 
		
		/// <summary>
		/// Selects every column of the customer whose key matches. The key parameter is declared as
		/// a Unicode string of up to 5 characters.
		/// </summary>
		public static OleDbCommand GetSelectOneCommand( string CustomerID ) 
		{
			OleDbConnection conn = new OleDbConnection( GetConnectionString() );
			OleDbCommand cmd = conn.CreateCommand();
			cmd.CommandType = CommandType.Text;
			cmd.CommandText = "Select * From Customers Where CustomerID = @CustomerID ";
			OleDbParameter prmCustomerID = new OleDbParameter("@CustomerID", OleDbType.VarWChar, 5 );
			prmCustomerID.Direction = ParameterDirection.Input; 
			prmCustomerID.Value = CustomerID;    
			cmd.Parameters.Add( prmCustomerID ); 
			return cmd;  
		}
		/// <summary>
		/// Lists eleven named columns of every customer, with no filter, ordering or parameters.
		/// </summary>
		public static OleDbCommand GetSearchCommand() 
		{
			OleDbConnection conn = new OleDbConnection( GetConnectionString() );
			OleDbCommand cmd = conn.CreateCommand();
			cmd.CommandType = CommandType.Text;
			cmd.CommandText = "Select CustomerID,CompanyName,ContactName,ContactTitle,Address,City,Region,PostalCode,Country,Phone,Fax From Customers";
			return cmd;  
		}
		public static OleDbCommand GetUpdateCommand( string CompanyName, string ContactName, string ContactTitle, string Address, string City, string Region, string PostalCode, string Country, string Phone, string Fax, string CustomerID ) 
		{
			OleDbConnection conn = new OleDbConnection( GetConnectionString() );
			OleDbCommand cmd = conn.CreateCommand();
			cmd.CommandType = CommandType.Text;
			// The OLE DB provider binds parameters by their position in the Parameters collection,
			// not by name. They are therefore added in the order they appear in this text: the ten
			// SET values first, then CustomerID last for the WHERE clause. Reordering the Add
			// calls would write values into the wrong columns.
			cmd.CommandText = "UPDATE Customers SET CompanyName=@CompanyName, ContactName=@ContactName, ContactTitle=@ContactTitle, Address=@Address, City=@City, Region=@Region, PostalCode=@PostalCode, Country=@Country, Phone=@Phone, Fax=@Fax  Where CustomerID=@CustomerID ";     
			OleDbParameter prmCompanyName = new OleDbParameter("@CompanyName", OleDbType.VarWChar,40 );
			prmCompanyName.Direction = ParameterDirection.Input;
			prmCompanyName.Value = CompanyName; 
			cmd.Parameters.Add( prmCompanyName );  
			OleDbParameter prmContactName = new OleDbParameter("@ContactName", OleDbType.VarWChar,30 );
			prmContactName.Direction = ParameterDirection.Input;
			prmContactName.Value = ContactName; 
			cmd.Parameters.Add( prmContactName );  
			OleDbParameter prmContactTitle = new OleDbParameter("@ContactTitle", OleDbType.VarWChar,30 );
			prmContactTitle.Direction = ParameterDirection.Input;
			prmContactTitle.Value = ContactTitle; 
			cmd.Parameters.Add( prmContactTitle );  
			OleDbParameter prmAddress = new OleDbParameter("@Address", OleDbType.VarWChar,60 );
			prmAddress.Direction = ParameterDirection.Input;
			prmAddress.Value = Address; 
			cmd.Parameters.Add( prmAddress );  
			OleDbParameter prmCity = new OleDbParameter("@City", OleDbType.VarWChar,15 );
			prmCity.Direction = ParameterDirection.Input;
			prmCity.Value = City; 
			cmd.Parameters.Add( prmCity );  
			OleDbParameter prmRegion = new OleDbParameter("@Region", OleDbType.VarWChar,15 );
			prmRegion.Direction = ParameterDirection.Input;
			prmRegion.Value = Region; 
			cmd.Parameters.Add( prmRegion );  
			OleDbParameter prmPostalCode = new OleDbParameter("@PostalCode", OleDbType.VarWChar,10 );
			prmPostalCode.Direction = ParameterDirection.Input;
			prmPostalCode.Value = PostalCode; 
			cmd.Parameters.Add( prmPostalCode );  
			OleDbParameter prmCountry = new OleDbParameter("@Country", OleDbType.VarWChar,15 );
			prmCountry.Direction = ParameterDirection.Input;
			prmCountry.Value = Country; 
			cmd.Parameters.Add( prmCountry );  
			OleDbParameter prmPhone = new OleDbParameter("@Phone", OleDbType.VarWChar,24 );
			prmPhone.Direction = ParameterDirection.Input;
			prmPhone.Value = Phone; 
			cmd.Parameters.Add( prmPhone );  
			OleDbParameter prmFax = new OleDbParameter("@Fax", OleDbType.VarWChar,24 );
			prmFax.Direction = ParameterDirection.Input;
			prmFax.Value = Fax; 
			cmd.Parameters.Add( prmFax );  
			OleDbParameter prmCustomerID = new OleDbParameter("@CustomerID", OleDbType.VarWChar, 5 );
			prmCustomerID.Direction = ParameterDirection.Input; 
			prmCustomerID.Value = CustomerID;    
			cmd.Parameters.Add( prmCustomerID ); 
			return cmd;  
		}
		public static OleDbCommand GetInsertCommand( string CustomerID, string CompanyName, string ContactName, string ContactTitle, string Address, string City, string Region, string PostalCode, string Country, string Phone, string Fax  ) 
		{
			OleDbConnection conn = new OleDbConnection( GetConnectionString() );
			OleDbCommand cmd = conn.CreateCommand();
			cmd.CommandType = CommandType.Text;
			// Parameters follow the same positional rule, so they are added in the order of the
			// VALUES list, with CustomerID first rather than last as in the update command.
			cmd.CommandText = "INSERT INTO Customers (CustomerID, CompanyName, ContactName, ContactTitle, Address, City, Region, PostalCode, Country, Phone, Fax ) Values(@CustomerID, @CompanyName, @ContactName, @ContactTitle, @Address, @City, @Region, @PostalCode, @Country, @Phone, @Fax)";
			OleDbParameter prmCustomerID = new OleDbParameter("@CustomerID", OleDbType.VarWChar, 5 );
			prmCustomerID.Direction = ParameterDirection.Input; 
			prmCustomerID.Value = CustomerID;                                                                                                    
			cmd.Parameters.Add( prmCustomerID );                                                                                                 
			OleDbParameter prmCompanyName = new OleDbParameter("@CompanyName", OleDbType.VarWChar,40 );
			prmCompanyName.Direction = ParameterDirection.Input;
			prmCompanyName.Value = CompanyName;  
			cmd.Parameters.Add( prmCompanyName );
			OleDbParameter prmContactName = new OleDbParameter("@ContactName", OleDbType.VarWChar,30 );
			prmContactName.Direction = ParameterDirection.Input;
			prmContactName.Value = ContactName;  
			cmd.Parameters.Add( prmContactName );
			OleDbParameter prmContactTitle = new OleDbParameter("@ContactTitle", OleDbType.VarWChar,30 );
			prmContactTitle.Direction = ParameterDirection.Input;
			prmContactTitle.Value = ContactTitle;  
			cmd.Parameters.Add( prmContactTitle );
			OleDbParameter prmAddress = new OleDbParameter("@Address", OleDbType.VarWChar,60 );
			prmAddress.Direction = ParameterDirection.Input;
			prmAddress.Value = Address;  
			cmd.Parameters.Add( prmAddress );
			OleDbParameter prmCity = new OleDbParameter("@City", OleDbType.VarWChar,15 );
			prmCity.Direction = ParameterDirection.Input;
			prmCity.Value = City;  
			cmd.Parameters.Add( prmCity );
			OleDbParameter prmRegion = new OleDbParameter("@Region", OleDbType.VarWChar,15 );
			prmRegion.Direction = ParameterDirection.Input;
			prmRegion.Value = Region;  
			cmd.Parameters.Add( prmRegion );
			OleDbParameter prmPostalCode = new OleDbParameter("@PostalCode", OleDbType.VarWChar,10 );
			prmPostalCode.Direction = ParameterDirection.Input;
			prmPostalCode.Value = PostalCode;  
			cmd.Parameters.Add( prmPostalCode );
			OleDbParameter prmCountry = new OleDbParameter("@Country", OleDbType.VarWChar,15 );
			prmCountry.Direction = ParameterDirection.Input;
			prmCountry.Value = Country;  
			cmd.Parameters.Add( prmCountry );
			OleDbParameter prmPhone = new OleDbParameter("@Phone", OleDbType.VarWChar,24 );
			prmPhone.Direction = ParameterDirection.Input;
			prmPhone.Value = Phone;  
			cmd.Parameters.Add( prmPhone );
			OleDbParameter prmFax = new OleDbParameter("@Fax", OleDbType.VarWChar,24 );
			prmFax.Direction = ParameterDirection.Input;
			prmFax.Value = Fax;  
			cmd.Parameters.Add( prmFax );
			return cmd;  
		}
		public static OleDbCommand GetDeleteCommand( string CustomerID ) 
		{
			OleDbConnection conn = new OleDbConnection( GetConnectionString() );
			OleDbCommand cmd = conn.CreateCommand();
			cmd.CommandType = CommandType.Text;
			cmd.CommandText = "DELETE FROM Customers Where  CustomerID=@CustomerID ";
			OleDbParameter prmCustomerID = new OleDbParameter("@CustomerID", OleDbType.VarWChar,5);
			prmCustomerID.Direction = ParameterDirection.Input; 
			prmCustomerID.Value = CustomerID;    
			cmd.Parameters.Add(prmCustomerID);
			return cmd;       
		} 
		
		
		/// <summary>
		/// Hands back the reader produced from the command. The caller owns it and should dispose
		/// it, as GetOrdersDataset does with a using block around the order reader.
		/// </summary>
		public static OleDbDataReader GetSelectOneReader(string CustomerID ) 
		{
      OleDbCommand cmd = GetSelectOneCommand(CustomerID);
			return(OleDbDataReader)DataManager.GetDataReader(cmd);
		}
		/// <summary>
		/// Runs the same query as GetSelectOneReader but returns a DataSet; GetExportDataset reads
		/// its first table.
		/// </summary>
		public static DataSet GetSelectOneDataSet(string CustomerID ) 
		{
      OleDbCommand cmd = GetSelectOneCommand(CustomerID);
			return DataManager.GetDatset(cmd);
		}
		public static OleDbDataReader GetSearchReader() 
		{
			OleDbCommand cmd = GetSearchCommand();
			return(OleDbDataReader)DataManager.GetDataReader(cmd);
		}
		public static DataSet GetSearchDataSet() 
		{
      OleDbCommand cmd = GetSearchCommand();
			return DataManager.GetDatset(cmd);
		}
		/// <summary>
		/// Takes CustomerID first, matching GetInsertCommand, while UpdateRecord takes it last, so
		/// the two signatures do not line up.
		/// </summary>
		public static int InsertRecord(string CustomerID, string CompanyName, string ContactName, string ContactTitle, string Address, string City, string Region, string PostalCode, string Country, string Phone, string Fax ) 
		{
			OleDbCommand cmd = GetInsertCommand( CustomerID, CompanyName, ContactName, ContactTitle, Address, City, Region, PostalCode, Country, Phone, Fax  );
			return DataManager.ExecuteNonQuery(cmd);
		}
		public static int UpdateRecord( string CompanyName, string ContactName, string ContactTitle, string Address, string City, string Region, string PostalCode, string Country, string Phone, string Fax, string CustomerID ) 
		{
			OleDbCommand cmd = GetUpdateCommand(CompanyName, ContactName, ContactTitle, Address, City, Region, PostalCode, Country, Phone, Fax, CustomerID	);    
			return DataManager.ExecuteNonQuery(cmd);
		}
		public static int DeleteRecord( string CustomerID) 
		{  
			OleDbCommand cmd = GetDeleteCommand(CustomerID);
			return DataManager.ExecuteNonQuery(cmd);
		}
		/// <summary>
		/// GetExportDataset
		/// </summary>
		public static DataSet GetExportDataset(string[] CustomerID ) 
		{
			DataSet  ResultSet = new DataSet ();
			DataTable dt = GetSelectOneDataSet (CustomerID[0]).Tables[0];
			dt.TableName = "Customers";
			// Clone copies only the columns, not the rows, so the loop can start at index 0 and
			// still add the first customer's row exactly once. The table was renamed first so that
			// later lookups by the name Customers find it.
			ResultSet.Tables.Add (dt.Clone ());
			for (int i=0; i<= CustomerID.Length -1; i+=1 ) 
			{
				dt = GetSelectOneDataSet (CustomerID[i]).Tables[0];
				foreach(DataRow dr in dt.Rows ) 
				{ 
					// ItemArray copies the values into a new row of the result table, since a
					// DataRow that already belongs to another table cannot be added directly.
					ResultSet.Tables ["Customers"].Rows.Add(dr.ItemArray);
				} /* foreach */
			} /* for CustomerID = 0 to CustomerID.GetUpperBound(0) */
			System.Data.DataSet ordersDataset = GetOrdersDataset (CustomerID);
			// GetOrdersDataset adds no table when none of the customers has orders, so the Orders
			// table and the relation are created only when at least one order was found.
			if (ordersDataset.Tables.Count > 0) 
			{
				dt = ordersDataset.Tables[0];
				ResultSet.Tables.Add (dt.Copy ());
				System.Data.DataColumn[] pk, fk;
				pk = new System.Data.DataColumn [] {ResultSet.Tables ["Customers"].Columns ["CustomerID"]};
				fk = new System.Data.DataColumn [] { ResultSet.Tables["Orders"].Columns["CustomerID"]};
				// Links Customers.CustomerID to Orders.CustomerID, and Nested makes XML written
				// from this DataSet place each customer's orders inside its customer element.
				// Adding the relation also puts a unique constraint on Customers.CustomerID, so an
				// ID repeated in the input array makes this step throw.
				System.Data.DataRelation dtr = new System.Data.DataRelation ("OrdersCustomers", pk, fk);
				dtr.Nested = true;
				ResultSet.Relations.Add (dtr);
			} /* if (ordersDataset.Tables.Count > 0) */
			return ResultSet;
		}
		public static OleDbDataReader GetOrdersCollectionReader(string CustomerID ) 
		{
      OleDbCommand cmd = GetOrdersCollectionCommand(CustomerID);
			return(OleDbDataReader)DataManager.GetDataReader(cmd);
		}
		/// <summary>
		/// Selects only the order keys for one customer; GetOrdersDataset then fetches the full
		/// order rows one at a time.
		/// </summary>
		public static OleDbCommand GetOrdersCollectionCommand( string CustomerID ) 
		{
			OleDbConnection conn = new OleDbConnection( GetConnectionString() );
			OleDbCommand cmd = conn.CreateCommand();
			cmd.CommandType = CommandType.Text;
			cmd.CommandText = "Select OrderID From Orders Where CustomerID = @CustomerID";
			OleDbParameter prmCustomerID = new OleDbParameter("@CustomerID", OleDbType.VarWChar, 50 );
			prmCustomerID.Direction = ParameterDirection.Input; 
			prmCustomerID.Value = CustomerID;    
			cmd.Parameters.Add( prmCustomerID ); 
			return cmd;  
		}
		/// <summary>
		/// Builds one Orders table holding the orders of the given customers. It issues one query
		/// per customer for the order IDs, then one per order for its row. The table takes the
		/// first order's layout while the DataSet is still empty. If no orders are found, the
		/// returned DataSet has no tables at all.
		/// </summary>
		private static DataSet GetOrdersDataset(string[] CustomerID) 
		{
			DataSet ResultSet = new DataSet();
			for (int i = 0; i < CustomerID.Length; i++)
			{
				using (SafeDataReader reader = new SafeDataReader(GetOrdersCollectionReader(CustomerID[i])))
				{
					while (reader.Read())
					{
						int OrderID = reader.GetInt32("OrderID");
						DataTable dt = DLOrders.GetSelectOneDataSet(OrderID).Tables[0];
						// Renaming before the clone names the created table Orders, which the row
						// lookups here and GetExportDataset both depend on.
						dt.TableName = "Orders";
						if (ResultSet.Tables.Count == 0)
						{
							ResultSet.Tables.Add(dt.Clone());
						}
						foreach(DataRow dr in dt.Rows ) 
						{ 
							ResultSet.Tables["Orders"].Rows.Add(dr.ItemArray);
						} /* foreach */
					} /* while (reader.Read()) */
				} /* using */
			} /* for i = 0 to CustomerID.GetUpperBound(0) */
			return ResultSet;
		}
	} /* public class DLCustomers */
}
