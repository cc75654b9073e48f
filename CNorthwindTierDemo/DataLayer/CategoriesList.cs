/*
 * Loads category ID and name pairs into a read-only name-value list and keeps one shared copy in a
 * static field. GetList fetches through the CSLA data portal on first use, which runs
 * DataPortal_Fetch. That method reads rows from the reader GetLookupReader builds over the command
 * from GetLookupCommand. The copy is reused until InvalidateCache clears it, and the next GetList
 * then fetches again.
 */
using System;
using System.Text;
using System.Data;
using Csla;
using Csla.Data;
using System.Data.OleDb;
using FenteDor.Services;

namespace CNorthwindTierDemo.DataLayer 
{
  [Serializable()]
  public class CategoriesList : NameValueListBase<int, string>
  {
    #region Initialize and Cache

    [NonSerialized()]
    private static CategoriesList mList;

    public static int DefaultItem()
    {
      CategoriesList list = GetList();
      // An empty Categories table gives an empty list, so no first key exists and the call throws
      // instead of returning a default.
      if (list.Count > 0)
        return list.Items[0].Key;
      else
        throw new System.NullReferenceException("No items available; default item can not be returned");
    }

    public static CategoriesList GetList()
    {
      if (mList == null)
        mList = DataPortal.Fetch<CategoriesList>(new Criteria(typeof(CategoriesList)));
      return mList;
    }

    public static void InvalidateCache()
    {
      mList = null;
    }

    private CategoriesList()
    { /* require use of factory methods */ }

    #endregion

    #region ConnectionString
    /// <summary>
    /// Returns the connection string for the database this dataaccess block works with.
    /// </summary>
    /// <returns></returns>
    public static string GetConnectionString() 
    {
      const string connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\\Northwind.mdb;";
      return connectionString;
    } // GetConnectionString
    #endregion 

    #region Reader
    public static OleDbDataReader GetLookupReader() 
    {
      OleDbCommand cmd = GetLookupCommand();
      return(OleDbDataReader)DataManager.GetDataReader(cmd);
    }

    private void DataPortal_Fetch(Criteria criteria)
    {
      // Change events are off while rows are added and are restored at the end, so bound listeners
      // see no per-row changes. The list is unlocked only for the loading loop and locked again
      // before the reader is disposed.
      this.RaiseListChangedEvents = false;
      using (SafeDataReader reader = new SafeDataReader(GetLookupReader()))
      {
        IsReadOnly = false;
        while (reader.Read())
        {
          this.Add(new NameValuePair (
            reader.GetInt32("CategoryID"),
            reader.GetString("CategoryName")));
        }
        IsReadOnly = true;
      }
      RaiseListChangedEvents = true;
    }
    #endregion

    #region Command

    public static OleDbCommand GetLookupCommand() 
    {
      OleDbConnection conn = new OleDbConnection( GetConnectionString() );
      OleDbCommand cmd = conn.CreateCommand();
      cmd.CommandType = CommandType.Text;
      cmd.CommandText = "Select Categories.CategoryName,"  +
        "Categories.CategoryID" +
        " From Categories";            
      return cmd;  
    }
    #endregion
  } // CategoriesList
} // namespace
