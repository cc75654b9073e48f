' Builds the parameter lists for the select, search, update, insert and delete commands of the
' data source held by Program.ConnectionBuilderInstance, and shows each list in its own grid.
' SetupParamersGrid fills one typed SPParameters dataset per command from stored procedure
' metadata, from the table's column list, or from "@" names scanned out of SQL text, depending on
' the command type. When Next is pressed, the Load methods rebuild each command's ParameterList
' from its grid rows, and table search commands get a generated Where clause. GenerateSPColumns
' then runs the select command with those parameters, and control passes to the mapping form.
Option Explicit On

Imports FenteDor.Services.ColumnManager
Imports System.Xml
Imports System.Text

''' <summary>
''' A wizard step built on WizardTemplate. It reads and writes command state only through the shared
''' Program instances and its own per-command datasets, so the data source must already be set up on
''' ConnectionBuilderInstance before SetupParamersGrid runs.
''' </summary>
Public Class ParameterBuilderForm : Inherits WizardTemplate

    ''' <summary>
    ''' One typed dataset per command, each holding the rows bound to that command's grid. Select
    ''' and search are always recreated in SetupParamersGrid. Update, insert and delete stay Nothing
    ''' when the data source has no such command, and the matching Load method then does nothing.
    ''' </summary>
    Private SelectParameterDataset As SPParameters
    Private UpdateParameterDataset As SPParameters
    Private DeleteParameterDataset As SPParameters
    Private InsertParameterDataset As SPParameters
    Private SearchParameterDataset As SPParameters
    ''' <summary>
    ''' Set True by the Load handler and never reset. As a result, saved search operators from an
    ''' existing data source are copied into the grid only when SetupParamersGrid runs before the
    ''' form's Load event has fired.
    ''' </summary>
    Private Loaded As Boolean = False

    ''' <summary>
    ''' Rebuilds every grid from scratch. The datasets are replaced, each grid is unbound, and then
    ''' each command is read according to its CommandType and rebound. Grid columns are hidden by
    ''' position, so the numbers depend on the column order of SPParameters.ParameterTable;
    ''' reordering that table changes which columns disappear.
    ''' </summary>
    Sub SetupParamersGrid()

        ' Dropping the old datasets first means a command that no longer exists ends up with a
        ' Nothing dataset rather than keeping rows from an earlier run.
        SelectParameterDataset = Nothing
        UpdateParameterDataset = Nothing
        DeleteParameterDataset = Nothing
        InsertParameterDataset = Nothing
        SearchParameterDataset = Nothing

        ' Only these two are created unconditionally, because the select and search commands are
        ' read below without a null check.
        SelectParameterDataset = New SPParameters
        SearchParameterDataset = New SPParameters

        'Reset the grid contents 
        grdSelectParameters.DataSource = Nothing
        ' Unbinding all five grids before rebinding lets each grid generate its columns from the
        ' new table instead of keeping columns from the previous binding.
        grdUpdateParameters.DataSource = Nothing
        grdInsertParameters.DataSource = Nothing
        grdDeleteParameters.DataSource = Nothing
        grdSearchParameters.DataSource = Nothing


        ' Stored procedure: the rows come from the procedure's metadata through
        ' GetProcedureParameters. Fewer column positions are hidden here than in the table branch,
        ' where the rows are built from the command's column list.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
            GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand, SelectParameterDataset)
            grdSelectParameters.DataSource = SelectParameterDataset.ParameterTable
            'Hide the direction and dataype and paramter name columns as we will get this from the sp directly
            grdSelectParameters.Columns(1).Visible = False
            grdSelectParameters.Columns(8).Visible = False

        ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
            'Get the list of sp parameters from the table coluns
            GetSelectParameters(SelectParameterDataset)
            grdSelectParameters.DataSource = SelectParameterDataset.ParameterTable
            'Hide the direction and dataype columns
            grdSelectParameters.Columns(1).Visible = False
            grdSelectParameters.Columns(3).Visible = False
            grdSelectParameters.Columns(5).Visible = False
            grdSelectParameters.Columns(6).Visible = False
            grdSelectParameters.Columns(7).Visible = False
            grdSelectParameters.Columns(8).Visible = False
        Else
            ' Any other command type is treated as SQL text, and its parameter names are scanned
            ' out of CommandText. Those rows carry only a name and Input direction, so the user
            ' supplies the rest in the grid.
            GetSqlParameters(SelectParameterDataset, Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText)
            grdSelectParameters.DataSource = SelectParameterDataset.ParameterTable
            'Hide the direction and dataype columns
            grdSelectParameters.Columns(1).Visible = False
            grdSelectParameters.Columns(8).Visible = False
        End If
        'Fill the Search command parameters 
        If Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
            ' The search command goes through the same three-way choice as select. In the table
            ' branch, however, it is filled by GetSearchParameters, which uses the selection flag
            ' instead of the key flag.
            GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand, SearchParameterDataset)
            grdSearchParameters.DataSource = SearchParameterDataset.ParameterTable
            'Hide the direction and dataype and paramter name columns as we will get this from the sp directly
            grdSearchParameters.Columns(1).Visible = False
            grdSearchParameters.Columns(8).Visible = False

        ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table Then
            'Get the list of sp parameters from the table coluns
            GetSearchParameters(SearchParameterDataset)
            ' In this branch positions 2 through 7 are hidden while position 8 stays visible.
            ' Position 8 is the column relabelled AND/OR just below, whose values
            ' LoadSearchParamtersCollection uses as the connectors in the Where clause.
            grdSearchParameters.DataSource = SearchParameterDataset.ParameterTable
            'Hide the direction and dataype columns
            grdSearchParameters.Columns(2).Visible = False
            grdSearchParameters.Columns(3).Visible = False
            grdSearchParameters.Columns(4).Visible = False
            grdSearchParameters.Columns(5).Visible = False
            grdSearchParameters.Columns(6).Visible = False
            grdSearchParameters.Columns(7).Visible = False
        Else
            GetSqlParameters(SearchParameterDataset, Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText)
            grdSearchParameters.DataSource = SearchParameterDataset.ParameterTable
            'Hide the direction and dataype columns
            grdSearchParameters.Columns(1).Visible = False
            grdSearchParameters.Columns(8).Visible = False
        End If

        'Set the Operator as header
        Me.grdSearchParameters.Columns(8).HeaderText = "AND/OR"

        ' Restores operator and AND/OR choices from an existing data source by matching each
        ' search row to a saved ParameterManager with the same Name. A row with no match keeps an
        ' empty operator, which in table mode means LoadSearchParamtersCollection leaves it out of
        ' the Where clause. If two saved parameters share a name, the later one in the list wins.
        If Not Loaded Then
            If Program.ConnectionBuilderInstance.ExistingDataSource IsNot Nothing _
            AndAlso Program.ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.ParameterList IsNot Nothing Then
                'Take values for parameter rows
                Dim ParemeterRow As SPParameters.ParameterTableRow
                For Each ParemeterRow In SearchParameterDataset.ParameterTable.Rows
                    Dim ParamManager As ParameterManager
                    For Each ParamManager In Program.ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.ParameterList
                        If ParamManager.Name = ParemeterRow.Name Then
                            ParemeterRow._Operator = ParamManager.Op
                            ParemeterRow.AndOr = ParamManager.AndOr
                        End If
                    Next
                Next
            End If
        End If

        'Disable the other tabs if columns have not been selected
        EnableTabs()

        'Set the tabs according to the tabe selected. 

        'If the command was a stored procedure, fill the Insert, Delete & Update command controls
        'We will get  this from the sp parameters  information directly
        If Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand IsNot Nothing Then
            ' The update dataset is created only when the data source has an update command.
            ' Otherwise the field stays Nothing, and LoadUpdateParamtersCollection skips it.
            UpdateParameterDataset = New SPParameters
            If Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand, UpdateParameterDataset)
                grdUpdateParameters.DataSource = UpdateParameterDataset.ParameterTable
                'Hide the Direction, data type, Param Value & parameter name columns as we will get this from the sp directly
                grdUpdateParameters.Columns(1).Visible = False
                grdUpdateParameters.Columns(3).Visible = False
                grdUpdateParameters.Columns(8).Visible = False

            ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandType = EnumerationManager.CommandType.Table Then
                'Get the list of sp parameters from the table coluns
                GetUpdateParameters(UpdateParameterDataset)
                grdUpdateParameters.DataSource = UpdateParameterDataset.ParameterTable
                'Hide the direction and dataype columns
                grdUpdateParameters.Columns(1).Visible = False
                grdUpdateParameters.Columns(3).Visible = False
                grdUpdateParameters.Columns(5).Visible = False
                grdUpdateParameters.Columns(6).Visible = False
                grdUpdateParameters.Columns(7).Visible = False
                grdUpdateParameters.Columns(8).Visible = False
            Else
                GetSqlParameters(UpdateParameterDataset, Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandText)
                grdUpdateParameters.DataSource = UpdateParameterDataset.ParameterTable
                'Hide the direction and dataype and paramter name columns as we will get this from the sp directly
                grdUpdateParameters.Columns(1).Visible = False
                grdUpdateParameters.Columns(3).Visible = False
                grdUpdateParameters.Columns(5).Visible = False
                grdUpdateParameters.Columns(8).Visible = False
            End If
            'so we do not find Update Command, then we can disable that tab control.

        Else
            Dim TempControl As Control

            ' A missing update command disables every direct child of the UpdateCommand container
            ' on the form. This has to come after the EnableTabs call above, which re-enables all
            ' three containers on every run.
            For Each TempControl In UpdateCommand.Controls
                TempControl.Enabled = False
            Next

        End If

        ' Insert follows the same pattern as update. In its stored procedure branch, position 5 is
        ' hidden instead of position 3.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand IsNot Nothing Then
            InsertParameterDataset = New SPParameters
            If Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand, InsertParameterDataset)
                grdInsertParameters.DataSource = InsertParameterDataset.ParameterTable
                'Hide the direction, dataType, Param Value and parameter name columns as we will get this from the sp directly
                grdInsertParameters.Columns(1).Visible = False
                grdInsertParameters.Columns(5).Visible = False
                grdInsertParameters.Columns(8).Visible = False

            ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandType = EnumerationManager.CommandType.Table Then
                'Get the list of sp parameters from the table coluns
                GetInsertParameters(InsertParameterDataset)
                grdInsertParameters.DataSource = InsertParameterDataset.ParameterTable
                'Hide the direction and dataype columns
                grdInsertParameters.Columns(1).Visible = False
                grdInsertParameters.Columns(3).Visible = False
                grdInsertParameters.Columns(5).Visible = False
                grdInsertParameters.Columns(6).Visible = False
                grdInsertParameters.Columns(7).Visible = False
                grdInsertParameters.Columns(8).Visible = False
            Else
                GetSqlParameters(InsertParameterDataset, Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandText)
                grdInsertParameters.DataSource = InsertParameterDataset.ParameterTable
                grdInsertParameters.Columns(1).Visible = False
                grdInsertParameters.Columns(3).Visible = False
                grdInsertParameters.Columns(5).Visible = False
                grdInsertParameters.Columns(8).Visible = False
            End If

        Else
            Dim TempControl As Control

            For Each TempControl In InsertCommand.Controls
                TempControl.Enabled = False
            Next
        End If

        ' Delete mirrors update. A missing command disables its container; otherwise the dataset
        ' is filled from procedure metadata, the table's column list or the SQL text.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand IsNot Nothing Then
            DeleteParameterDataset = New SPParameters
            If Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand, DeleteParameterDataset)
                grdDeleteParameters.DataSource = DeleteParameterDataset.ParameterTable
                'Hide the direction, dataType, Param Value and parameter name columns as we will get this from the sp directly
                grdDeleteParameters.Columns(1).Visible = False
                grdDeleteParameters.Columns(3).Visible = False
                grdDeleteParameters.Columns(8).Visible = False

            ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandType = EnumerationManager.CommandType.Table Then
                'Get the list of sp parameters from the table coluns
                GetDeleteParameters(DeleteParameterDataset)
                grdDeleteParameters.DataSource = DeleteParameterDataset.ParameterTable
                'Hide the direction and dataype columns
                grdDeleteParameters.Columns(1).Visible = False
                grdDeleteParameters.Columns(3).Visible = False
                grdDeleteParameters.Columns(5).Visible = False
                grdDeleteParameters.Columns(6).Visible = False
                grdDeleteParameters.Columns(7).Visible = False
                grdDeleteParameters.Columns(8).Visible = False
            Else
                GetSqlParameters(DeleteParameterDataset, Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandText)
                grdDeleteParameters.DataSource = DeleteParameterDataset.ParameterTable
                grdDeleteParameters.Columns(1).Visible = False

                grdDeleteParameters.Columns(3).Visible = False
                grdDeleteParameters.Columns(5).Visible = False
                grdDeleteParameters.Columns(8).Visible = False
            End If
        Else
            Dim TempControl As Control
            For Each TempControl In DeleteCommand.Controls
                TempControl.Enabled = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates a combo column bound to a DataType2 property of the grid rows. Its item list is
    ''' supplied separately, as GetDataTypes does by setting DataSource, DisplayMember and
    ''' ValueMember.
    ''' </summary>
    Private Function CreateDataTypeColumn() As DataGridViewComboBoxColumn
        Dim Column As New DataGridViewComboBoxColumn
        With Column
            .DataPropertyName = "DataType2"
            .HeaderText = "Data Type"
            .MaxDropDownItems = 10
            .FlatStyle = FlatStyle.Standard
        End With

        Return Column
    End Function
    ''' <summary>
    ''' Same shape as CreateDataTypeColumn, but bound to a Direction2 property. GetDirections
    ''' supplies its item list.
    ''' </summary>
    Private Function CreateDirectionColumn() As DataGridViewComboBoxColumn
        Dim Column As New DataGridViewComboBoxColumn
        With Column
            .DataPropertyName = "Direction2"
            .HeaderText = "Direction"
            .MaxDropDownItems = 10
            .FlatStyle = FlatStyle.Flat
        End With

        Return Column
    End Function
    ''' <summary>
    ''' Fills the dataset's DataTypeTable with one row per SqlDbType value and makes that table the
    ''' combo column's list. Each listed provider, Oracle, OLEDB, Access and ODBC included, uses the
    ''' SqlDbType names; a provider outside those cases adds no rows. DataTypeValue is a running
    ''' 1-based position, not the enum's numeric value: the first name returned gets 1, the second
    ''' gets 2. Rows are appended without clearing first, so calling it twice on the same dataset
    ''' lists each type twice.
    ''' </summary>
    Private Sub GetDataTypes(ByRef comboboxColumn As DataGridViewComboBoxColumn, _
                            ByVal ParameterDataset As SPParameters)

        Dim newRow As SPParameters.DataTypeTableRow
        Dim TempInt As Int32

        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                ' This DataSource is replaced at the end of the method by DataTypeTable, so only
                ' that final assignment takes effect.
                comboboxColumn.DataSource = System.Enum.GetValues(GetType(SqlDbType))
                Dim Prop As SqlDbType
                Dim obj As System.Enum

                For Each obj In UtilityManager.GetEnumValues(GetType(SqlDbType))
                    Prop = CType(obj, SqlDbType)
                    newRow = ParameterDataset.DataTypeTable.NewDataTypeTableRow
                    TempInt = TempInt + 1
                    newRow.DataTypeString = Prop.ToString
                    newRow.DataTypeValue = TempInt
                    ParameterDataset.DataTypeTable.AddDataTypeTableRow(newRow)
                Next

            Case EnumerationManager.ProviderType.Oracle
                Dim Prop As SqlDbType
                Dim obj As System.Enum

                For Each obj In UtilityManager.GetEnumValues(GetType(SqlDbType))
                    Prop = CType(obj, SqlDbType)
                    newRow = ParameterDataset.DataTypeTable.NewDataTypeTableRow
                    TempInt = TempInt + 1
                    newRow.DataTypeString = Prop.ToString
                    newRow.DataTypeValue = TempInt
                    ParameterDataset.DataTypeTable.AddDataTypeTableRow(newRow)
                Next


            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim Prop As SqlDbType
                Dim obj As System.Enum
                For Each obj In UtilityManager.GetEnumValues(GetType(SqlDbType))
                    Prop = CType(obj, SqlDbType)
                    newRow = ParameterDataset.DataTypeTable.NewDataTypeTableRow
                    TempInt = TempInt + 1
                    newRow.DataTypeString = Prop.ToString
                    newRow.DataTypeValue = TempInt
                    ParameterDataset.DataTypeTable.AddDataTypeTableRow(newRow)
                Next

            Case EnumerationManager.ProviderType.ODBC
                Dim Prop As SqlDbType
                Dim obj As System.Enum
                For Each obj In UtilityManager.GetEnumValues(GetType(SqlDbType))
                    Prop = CType(obj, SqlDbType)
                    newRow = ParameterDataset.DataTypeTable.NewDataTypeTableRow
                    TempInt = TempInt + 1
                    newRow.DataTypeString = Prop.ToString
                    newRow.DataTypeValue = TempInt
                    ParameterDataset.DataTypeTable.AddDataTypeTableRow(newRow)
                Next

        End Select


        ' The combo shows DataTypeString but stores DataTypeValue, so a bound cell holds the
        ' position number, not the type name.
        comboboxColumn.DataSource = ParameterDataset.DataTypeTable
        comboboxColumn.DisplayMember = "DataTypeString"
        comboboxColumn.ValueMember = "DataTypeValue"


    End Sub

    ''' <summary>
    ''' Works the same way as GetDataTypes, but for ParameterDirection. Each direction name gets a
    ''' 1-based position as its value, in the order UtilityManager.GetEnumValues returns them, and
    ''' rows are appended to DirectionTable without clearing it.
    ''' </summary>
    Private Sub GetDirections(ByRef comboboxColumn As DataGridViewComboBoxColumn, _
                                ByVal ParameterDataset As SPParameters)
        Dim newRow As SPParameters.DirectionTableRow
        Dim TempInt As Int32

        Dim Prop As ParameterDirection
        Dim obj As System.Enum
        For Each obj In UtilityManager.GetEnumValues(GetType(ParameterDirection))
            Prop = CType(obj, ParameterDirection)
            newRow = ParameterDataset.DirectionTable.NewDirectionTableRow
            TempInt = TempInt + 1
            newRow.DirectionString = Prop.ToString
            newRow.DirectionValue = TempInt
            ParameterDataset.DirectionTable.AddDirectionTableRow(newRow)
        Next
        comboboxColumn.DataSource = ParameterDataset.DirectionTable
        comboboxColumn.DisplayMember = "DirectionString"
        comboboxColumn.ValueMember = "DirectionValue"

    End Sub

    ''' <summary>
    ''' Adds one row for each parameter of the stored procedure named by Command.ObjectName,
    ''' choosing the metadata source by provider. PARAMETER_TYPE codes 1 to 4 become Input,
    ''' InputOutput, Output and ReturnValue; a row with any other code is added without a direction.
    ''' Errors are shown to the user and swallowed, so the caller binds whatever rows were added
    ''' before the failure.
    ''' </summary>
    Sub GetProcedureParameters(ByVal Command As CommandManager, ByVal ParameterDataset As SPParameters)
        Try
            Me.Cursor = Cursors.Default
            Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                Case EnumerationManager.ProviderType.SQLServer
                    Try

                        Dim Parameters As DataTable
                        ' SQL Server metadata is read through the OLE DB connection string, not
                        ' through ConnectionString.
                        Parameters = SchemaManager.GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString, Command.ObjectName)

                        Dim newRow As SPParameters.ParameterTableRow
                        Dim DataTypeString As String

                        For Each drow As DataRow In Parameters.Rows
                            newRow = ParameterDataset.ParameterTable.NewParameterTableRow
                            ' Binary parameters are skipped: when the .NET type mapped from
                            ' TYPE_NAME contains Byte[], no row is added. This matches the
                            ' table-based lists, which also leave out Byte[] columns.
                            DataTypeString = UtilityManager.GetNETTypeFromSQLType(drow("TYPE_NAME").ToString)
                            If Not DataTypeString.Contains("Byte[]") Then
                                newRow.Name = drow("PARAMETER_NAME").ToString
                                newRow.DataType = drow("TYPE_NAME").ToString
                                newRow.NetDataType = UtilityManager.GetNETTypeFromSQLType(newRow.DataType)
                                Select Case drow("PARAMETER_TYPE").ToString
                                    Case "1"
                                        ' The "G" format writes the enum name, for example
                                        ' "Input". The Load methods later turn that text back into
                                        ' a ParameterDirection with Enum.Parse.
                                        newRow.Direction = ParameterDirection.Input.ToString("G")
                                    Case "2"
                                        newRow.Direction = ParameterDirection.InputOutput.ToString("G")
                                    Case "3"
                                        newRow.Direction = ParameterDirection.Output.ToString("G")
                                    Case "4"
                                        newRow.Direction = ParameterDirection.ReturnValue.ToString("G")
                                End Select
                                ParameterDataset.ParameterTable.AddParameterTableRow(newRow)
                            End If
                        Next

                    Catch ex As Exception
                        ' The exception is shown, and any rows added before it stay in the
                        ' dataset.
                        UtilityManager.DisplayException(ex, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try

                Case EnumerationManager.ProviderType.Oracle
                    Try
                        Dim Parameters As DataTable
                        Parameters = SchemaManager.GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString, Command.ObjectName)

                        Dim newRow As SPParameters.ParameterTableRow
                        ' Unlike the SQL Server branch, Oracle keeps binary parameters and derives
                        ' the .NET type with GetNETTypeFromOracleType.
                        For Each drow As DataRow In Parameters.Rows
                            newRow = ParameterDataset.ParameterTable.NewParameterTableRow
                            newRow.Name = drow("PARAMETER_NAME").ToString
                            newRow.DataType = drow("TYPE_NAME").ToString
                            newRow.NetDataType = UtilityManager.GetNETTypeFromOracleType(newRow.DataType)
                            Select Case drow("PARAMETER_TYPE").ToString
                                Case "1"
                                    newRow.Direction = ParameterDirection.Input.ToString("G")
                                Case "2"
                                    newRow.Direction = ParameterDirection.InputOutput.ToString("G")
                                Case "3"
                                    newRow.Direction = ParameterDirection.Output.ToString("G")
                                Case "4"
                                    newRow.Direction = ParameterDirection.ReturnValue.ToString("G")
                            End Select
                            ParameterDataset.ParameterTable.AddParameterTableRow(newRow)
                        Next

                    Catch ex As Exception
                        UtilityManager.DisplayException(ex, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try

                Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                    Dim OleDbConnection1 As New OleDb.OleDbConnection
                    Try
                        Dim Parameters As DataTable


                        ' The OLE DB connection string, upper-cased, decides the route. A string
                        ' containing MSDASQL is read as ODBC metadata and one containing JET as
                        ' Access metadata; both come back as XML and are parsed by
                        ' GetODBCParameter. Exit Try leaves through the Finally, skipping the
                        ' schema query below.
                        If Program.ConnectionBuilderInstance.Connection.OledbConnectionString.ToUpper.IndexOf("MSDASQL") > -1 Then
                            Dim XmlParameters As String
                            XmlParameters = SchemaManager.GetODBCProcedureParameters(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Command.ObjectName)
                            GetODBCParameter(XmlParameters, ParameterDataset)
                            Exit Try
                        ElseIf Program.ConnectionBuilderInstance.Connection.OledbConnectionString.ToUpper.IndexOf("JET") > -1 Then
                            Dim XmlParameters As String
                            XmlParameters = SchemaManager.GetAccessProcedureParameters(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Command.ObjectName)
                            GetODBCParameter(XmlParameters, ParameterDataset)
                            Exit Try
                        End If

                        ' Otherwise the provider's schema collections are listed, and procedure
                        ' parameters are read only if one of them is named ProcedureParameters.
                        ' The connection opens with ConnectionString, while SchemaManager is given
                        ' OledbConnectionString.
                        OleDbConnection1.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                        OleDbConnection1.Open()
                        Parameters = OleDbConnection1.GetSchema
                        OleDbConnection1.Close()

                        Dim drow As DataRow
                        Dim drow2 As DataRow
                        ' For Each evaluates Parameters.Rows once, so reassigning Parameters
                        ' inside the loop does not change the rows being walked. The outer loop
                        ' still runs over the list of schema collections.
                        For Each drow In Parameters.Rows
                            If drow("CollectionName").ToString = "ProcedureParameters" Then
                                Parameters = SchemaManager.GetProcedureParameters(Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString, Command.ObjectName)
                                Dim newRow As SPParameters.ParameterTableRow
                                For Each drow2 In Parameters.Rows
                                    newRow = ParameterDataset.ParameterTable.NewParameterTableRow
                                    newRow.Name = drow2("PARAMETER_NAME").ToString
                                    ' DATA_TYPE is read as a number and passed to
                                    ' SchemaManager.GetDataType. The "G" text of the result
                                    ' becomes DataType, and the .NET type is then derived from
                                    ' that name as an OLE DB type.
                                    newRow.DataType = SchemaManager.GetDataType(Long.Parse(drow2("DATA_TYPE").ToString)).ToString("G")
                                    newRow.NetDataType = UtilityManager.GetNETTypeFromOleDbType(newRow.DataType)
                                    Select Case drow2("PARAMETER_TYPE").ToString
                                        Case "1"
                                            newRow.Direction = ParameterDirection.Input.ToString("G")
                                        Case "2"
                                            newRow.Direction = ParameterDirection.InputOutput.ToString("G")
                                        Case "3"
                                            newRow.Direction = ParameterDirection.Output.ToString("G")
                                        Case "4"
                                            newRow.Direction = ParameterDirection.ReturnValue.ToString("G")
                                    End Select
                                    ParameterDataset.ParameterTable.AddParameterTableRow(newRow)
                                Next
                            End If

                        Next
                    Catch ex As Exception
                        UtilityManager.DisplayException(ex, Me)
                    Finally
                        ' The connection can still be open if GetSchema or a later call failed, so
                        ' it is closed here.
                        If OleDbConnection1.State = ConnectionState.Open Then
                            OleDbConnection1.Close()
                        End If
                        Me.Cursor = Cursors.Default
                    End Try

                ' ODBC always takes the XML route, the same one OLE DB takes for MSDASQL
                ' connection strings.
                Case EnumerationManager.ProviderType.ODBC
                    Try
                        Dim XmlParameters As String
                        XmlParameters = SchemaManager.GetODBCProcedureParameters(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Command.ObjectName)
                        GetODBCParameter(XmlParameters, ParameterDataset)
                    Catch ex As Exception
                        UtilityManager.DisplayException(ex, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try
            End Select


        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    'Original function from the RalvoRix project.
    Private Sub GetODBCParameter(ByVal XmlParameters As String, ByVal ParameterDataset As SPParameters)

        ' Adds a row for each Parameter element in the XML; a Nothing string adds no rows, and
        ' malformed XML makes LoadXml throw to the caller, which shows the error. SourceColumn is
        ' the name with its prefix removed: ":pID" becomes "ID", "@ID" becomes "ID", and a plain
        ' "ID" stays as it is.
        If XmlParameters Is Nothing Then Exit Sub
        Dim doc1 As XmlDocument
        Dim Node As XmlNode
        Dim StrVal As String

        doc1 = New XmlDocument
        doc1.LoadXml(XmlParameters)
        Dim Nodelist As XmlNodeList
        Nodelist = doc1.GetElementsByTagName("Parameter")

        Dim Itr As Integer = 0

        Dim TempRow As SPParameters.ParameterTableRow

        For Each Node In Nodelist

            Itr = Itr + 1
            TempRow = ParameterDataset.ParameterTable.NewParameterTableRow

            ' The name is the text node of the Parameter element's first child, so the name
            ' element must come first in each Parameter element.
            StrVal = Node.FirstChild.FirstChild.Value
            TempRow.Name = StrVal
            'Assign parameter on the asis names, this includes any alterations if needes
            If StrVal.IndexOf(":p", 0) > -1 Then
                ' The ":p" test runs first so that an Oracle-style name loses both characters
                ' before the single-character "@" case is considered.
                TempRow.SourceColumn = StrVal.Remove(0, 2)
            ElseIf StrVal.IndexOf("@", 0) <> -1 Then
                TempRow.SourceColumn = StrVal.Remove(0, 1)
            Else
                TempRow.SourceColumn = StrVal
            End If

            ' The direction and DB type elements are optional; without them the row keeps no
            ' direction or data type. The DB type text is read as an OLE DB type name when
            ' NetDataType is derived.
            If Not Node.SelectSingleNode("ParameterDirection") Is Nothing Then
                TempRow.Direction = Node.SelectSingleNode("ParameterDirection").FirstChild.Value
            End If
            If Not Node.SelectSingleNode("ParameterDBType") Is Nothing Then
                TempRow.DataType = Node.SelectSingleNode("ParameterDBType").FirstChild.Value
                TempRow.NetDataType = UtilityManager.GetNETTypeFromOleDbType(TempRow.DataType)
            End If

            ParameterDataset.ParameterTable.AddParameterTableRow(TempRow)
        Next

    End Sub

    ''' <summary>
    ''' Asks the same cancel question as btnCancel_Click and, on Yes, closes the
    ''' ConnectionBuilderInstance form. No parameter lists are written back to the data source.
    ''' </summary>
    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click

        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Program.ConnectionBuilderInstance.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns to the command builder step. This form is only hidden, so its grids and datasets
    ''' remain until SetupParamersGrid runs again.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Hide()
            If Program.CommandBuilderInstance IsNot Nothing Then
                Program.CommandBuilderInstance.Show()
                Program.CommandBuilderInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Function IsDataTypeColumn(ByVal columnIndex As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Disables every direct child of the update, insert and delete containers. In Windows Forms,
    ''' controls nested inside a disabled child are also unusable.
    ''' </summary>
    Private Sub DisableTabs()
        Dim TempControl As Control

        For Each TempControl In UpdateCommand.Controls
            TempControl.Enabled = False
        Next

        For Each TempControl In Me.InsertCommand.Controls
            TempControl.Enabled = False
        Next

        For Each TempControl In Me.DeleteCommand.Controls
            TempControl.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' Counterpart of DisableTabs. SetupParamersGrid calls it first and then disables the
    ''' containers of any missing commands.
    ''' </summary>
    Private Sub EnableTabs()
        Dim TempControl As Control

        For Each TempControl In UpdateCommand.Controls
            TempControl.Enabled = True
        Next

        For Each TempControl In Me.InsertCommand.Controls
            TempControl.Enabled = True
        Next

        For Each TempControl In Me.DeleteCommand.Controls
            TempControl.Enabled = True
        Next

    End Sub

    Private Sub GetSelectParameters(ByVal ParameterDataset As SPParameters)
        'Select command only selects the primary keys
        Dim TempColumnInfo As ColumnManager
        Dim TempSPRow As SPParameters.ParameterTableRow

        For Each TempColumnInfo In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
            'We do not need the BLOB data types (byte[])
            If Not TempColumnInfo.DataType.Contains("Byte[]") AndAlso TempColumnInfo.IsPrimaryKey Then
                TempSPRow = ParameterDataset.ParameterTable.NewParameterTableRow
                ' NetDataType holds the column's .NET type name. LoadSelectParamtersCollection
                ' uses it to pick a placeholder value when the grid leaves Value empty.
                TempSPRow.NetDataType = TempColumnInfo.DataType
                TempSPRow.Size = TempColumnInfo.ColumnSize

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.SqlDataType.ToString

                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OleDbDataType.ToString

                    Case EnumerationManager.ProviderType.Oracle
                        TempSPRow.Name = ":p" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OracleDataType.ToString

                    Case EnumerationManager.ProviderType.ODBC
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OdbcDataType.ToString

                End Select
                TempSPRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(TempSPRow)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Unlike the select list, the only filter here is IsSelected, so both key and binary columns
    ''' are kept. Naming and type rules match GetSelectParameters.
    ''' </summary>
    Private Sub GetSearchParameters(ByVal ParameterDataset As SPParameters)
        'Search command selects all the selected columns
        Dim TempColumnInfo As ColumnManager
        Dim TempSPRow As SPParameters.ParameterTableRow

        For Each TempColumnInfo In Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList
            If TempColumnInfo.IsSelected Then
                TempSPRow = ParameterDataset.ParameterTable.NewParameterTableRow
                TempSPRow.NetDataType = TempColumnInfo.DataType
                TempSPRow.Size = TempColumnInfo.ColumnSize

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.SqlDataType.ToString

                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OleDbDataType.ToString

                    Case EnumerationManager.ProviderType.Oracle
                        TempSPRow.Name = ":p" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OracleDataType.ToString

                    Case EnumerationManager.ProviderType.ODBC
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OdbcDataType.ToString

                End Select
                TempSPRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(TempSPRow)
            End If
        Next
    End Sub

    Private Sub GetUpdateParameters(ByVal ParameterDataset As SPParameters)
        'for updat Command we select all the fields except the primary key
        Dim TempColumnInfo As ColumnManager
        Dim TempSPRow As SPParameters.ParameterTableRow

        For Each TempColumnInfo In Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList
            'Skip the BLOB data types (byte[])
            If Not TempColumnInfo.DataType.Contains("Byte[]") AndAlso Not TempColumnInfo.IsPrimaryKey AndAlso TempColumnInfo.IsSelected Then
                TempSPRow = ParameterDataset.ParameterTable.NewParameterTableRow
                TempSPRow.NetDataType = TempColumnInfo.DataType
                TempSPRow.Size = TempColumnInfo.ColumnSize

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.SqlDataType.ToString
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OleDbDataType.ToString
                    Case EnumerationManager.ProviderType.Oracle
                        TempSPRow.Name = ":p" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OdbcDataType.ToString
                End Select
                TempSPRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(TempSPRow)
            End If
        Next

        'Now we will add the temp SPRow again for the primary key
        For Each TempColumnInfo In Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList
            ' This second pass tests only IsPrimaryKey, so key columns are added whether or not
            ' they are selected or binary.
            If TempColumnInfo.IsPrimaryKey Then
                TempSPRow = ParameterDataset.ParameterTable.NewParameterTableRow
                TempSPRow.NetDataType = TempColumnInfo.DataType
                TempSPRow.Size = TempColumnInfo.ColumnSize

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.SqlDataType.ToString
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OleDbDataType.ToString
                    Case EnumerationManager.ProviderType.Oracle
                        TempSPRow.Name = ":p" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OdbcDataType.ToString
                End Select
                TempSPRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(TempSPRow)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Keys and non-keys are treated alike here, as long as the column is selected and its type
    ''' does not contain Byte[].
    ''' </summary>
    Private Sub GetInsertParameters(ByVal ParameterDataset As SPParameters)
        'Insert command selects all the selected columns
        Dim TempColumnInfo As ColumnManager
        Dim TempSPRow As SPParameters.ParameterTableRow

        For Each TempColumnInfo In Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList
            If Not TempColumnInfo.DataType.Contains("Byte[]") AndAlso TempColumnInfo.IsSelected Then
                TempSPRow = ParameterDataset.ParameterTable.NewParameterTableRow
                ' The bare column name is set first and then overwritten by the prefixed name in
                ' every provider case. It remains only for a provider outside the listed ones,
                ' which also leaves DataType unset.
                TempSPRow.Name = TempColumnInfo.ColumnName
                TempSPRow.NetDataType = TempColumnInfo.DataType
                TempSPRow.Size = TempColumnInfo.ColumnSize

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.SqlDataType.ToString
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OleDbDataType.ToString
                    Case EnumerationManager.ProviderType.Oracle
                        TempSPRow.Name = ":p" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OdbcDataType.ToString
                End Select
                TempSPRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(TempSPRow)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Key columns are listed whether binary or not. As with insert, the bare column name stands if
    ''' the provider matches no case.
    ''' </summary>
    Private Sub GetDeleteParameters(ByVal ParameterDataset As SPParameters)
        'Delete command selects only the primary key
        Dim TempColumnInfo As ColumnManager
        Dim TempSPRow As SPParameters.ParameterTableRow

        For Each TempColumnInfo In Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList
            If TempColumnInfo.IsPrimaryKey Then
                TempSPRow = ParameterDataset.ParameterTable.NewParameterTableRow
                TempSPRow.Name = TempColumnInfo.ColumnName
                TempSPRow.NetDataType = TempColumnInfo.DataType
                TempSPRow.Size = TempColumnInfo.ColumnSize

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.SqlDataType.ToString

                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OleDbDataType.ToString

                    Case EnumerationManager.ProviderType.Oracle
                        TempSPRow.Name = ":p" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        TempSPRow.Name = "@" & TempColumnInfo.ColumnName
                        TempSPRow.DataType = TempColumnInfo.OdbcDataType.ToString
                End Select

                TempSPRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(TempSPRow)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Copies the select grid rows into SelectCommand.ParameterList. The list is cleared and
    ''' rebuilt only when the dataset has rows; with no rows, the existing list is left untouched.
    ''' Each row's Direction and DataType text is parsed into enums ignoring case, so it must be a
    ''' valid name of ParameterDirection and of the provider's type enum, or Enum.Parse throws and
    ''' btnNext_Click shows the error.
    ''' </summary>
    Private Sub LoadSelectParamtersCollection()
        Dim Param As ParameterManager
        Dim SPRow As SPParameters.ParameterTableRow

        If SelectParameterDataset IsNot Nothing AndAlso SelectParameterDataset.ParameterTable.Rows.Count > 0 Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList.Clear()
            For Each SPRow In SelectParameterDataset.ParameterTable.Rows
                Param = New ParameterManager

                Param.Direction = System.Enum.Parse(GetType(ParameterDirection), SPRow.Direction, True)
                Param.Name = SPRow.Name
                ' Output and ReturnValue parameters get no value. An input row with an empty Value
                ' gets a placeholder chosen from NetDataType: a single space for strings, today's
                ' date, a new Guid, or the text "0" for anything else. These are the values
                ' GenerateSPColumns sends when it runs the select command.
                If SPRow.Direction <> "ReturnValue" _
                AndAlso SPRow.Direction <> "Output" _
                AndAlso SPRow.Direction <> "ReturnValue" _
                AndAlso SPRow.Direction <> "Output" Then
                    If Not SPRow.IsValueNull Then
                        Param.Value = SPRow.Value
                    ElseIf SPRow.NetDataType.Contains("String") Then
                        Param.Value = " "
                    ElseIf SPRow.NetDataType.Contains("DateTime") Then
                        Param.Value = Date.Today
                    ElseIf SPRow.NetDataType.Contains("Guid") Then
                        Param.Value = Guid.NewGuid()
                    Else
                        Param.Value = "0"
                    End If
                End If


                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        ' For SQL Server rows from procedure metadata, DataType is the server's
                        ' TYPE_NAME. Because parsing ignores case, "int" becomes SqlDbType.Int.
                        Param.SqlDataType = System.Enum.Parse(GetType(SqlDbType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.Oracle
                        Param.OracleDataType = System.Enum.Parse(GetType(OracleClient.OracleType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.ODBC
                        Param.OdbcDataType = System.Enum.Parse(GetType(Odbc.OdbcType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        Param.OleDbDataType = System.Enum.Parse(GetType(OleDb.OleDbType), SPRow.DataType, True)
                End Select

                If Not SPRow.IsNetDataTypeNull Then
                    Param.NetDataType = SPRow.NetDataType
                End If

                'Keep tract of the size for the correesponding data type 
                If Not SPRow.IsSizeNull Then
                    Param.Size = SPRow.Size
                End If

                ' SourceColumn is the name without its prefix, so "@ID" and ":pID" both give "ID".
                ' LoadSearchParamtersCollection writes SourceColumn into the Where clause as the
                ' column name.
                If SPRow.Name.IndexOf(":p", 0) > -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 2)
                ElseIf SPRow.Name.IndexOf("@", 0) <> -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 1)
                Else
                    Param.SourceColumn = SPRow.Name
                End If


                Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList.Add(Param)
                Param = Nothing
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same conversion as for select, but every value starts as Nothing instead of a placeholder.
    ''' Only a SQL Server UniqueIdentifier parameter gets a fresh Guid.
    ''' </summary>
    Private Sub LoadUpdateParamtersCollection()
        Dim Param As ParameterManager
        Dim SPRow As SPParameters.ParameterTableRow

        If UpdateParameterDataset IsNot Nothing AndAlso UpdateParameterDataset.ParameterTable.Rows.Count > 0 Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ParameterList.Clear()
            For Each SPRow In UpdateParameterDataset.ParameterTable.Rows

                Param = New ParameterManager
                Param.Direction = System.Enum.Parse(GetType(ParameterDirection), SPRow.Direction, True)
                Param.Name = SPRow.Name
                Param.Value = Nothing

                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        Param.SqlDataType = System.Enum.Parse(GetType(SqlDbType), SPRow.DataType, True)
                        'So any update command me was created form the SQL Server table will have the primary key of Guid
                        'Generate a value for the key so that we do not have a prompt for that field when the update program is being designed
                        If Param.SqlDataType = SqlDbType.UniqueIdentifier Then
                            Param.Value = Guid.NewGuid
                        End If
                    Case EnumerationManager.ProviderType.Oracle
                        Param.OracleDataType = System.Enum.Parse(GetType(OracleClient.OracleType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.ODBC
                        Param.OdbcDataType = System.Enum.Parse(GetType(Odbc.OdbcType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        Param.OleDbDataType = System.Enum.Parse(GetType(OleDb.OleDbType), SPRow.DataType, True)
                End Select

                If Not SPRow.IsNetDataTypeNull Then
                    Param.NetDataType = SPRow.NetDataType
                End If

                'Keep tract of the size for the correesponding data type 
                If Not SPRow.IsSizeNull Then
                    Param.Size = SPRow.Size
                End If

                If SPRow.Name.IndexOf(":p", 0) > -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 2)
                ElseIf SPRow.Name.IndexOf("@", 0) <> -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 1)
                Else
                    Param.SourceColumn = SPRow.Name
                End If

                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ParameterList.Add(Param)
                Param = Nothing
            Next

        End If

    End Sub

    ''' <summary>
    ''' Mirrors LoadUpdateParamtersCollection for the insert command, including the fresh Guid for
    ''' SQL Server UniqueIdentifier parameters. As there, an empty dataset leaves the existing list
    ''' in place.
    ''' </summary>
    Private Sub LoadInsertParamtersCollection()
        Dim Param As ParameterManager
        Dim SPRow As SPParameters.ParameterTableRow

        If InsertParameterDataset IsNot Nothing AndAlso InsertParameterDataset.ParameterTable.Rows.Count > 0 Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ParameterList.Clear()
            For Each SPRow In InsertParameterDataset.ParameterTable.Rows

                Param = New ParameterManager
                Param.Direction = System.Enum.Parse(GetType(ParameterDirection), SPRow.Direction, True)
                Param.Name = SPRow.Name
                Param.Value = Nothing
                'Get the data type
                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        Param.SqlDataType = System.Enum.Parse(GetType(SqlDbType), SPRow.DataType, True)
                        'So any update command me was created form the SQL Server table will have the primary key of Guid
                        'Generate a value for the key so that we do not have a prompt for that field when the update program is being designed
                        If Param.SqlDataType = SqlDbType.UniqueIdentifier Then
                            Param.Value = Guid.NewGuid
                        End If
                    Case EnumerationManager.ProviderType.Oracle
                        Param.OracleDataType = System.Enum.Parse(GetType(OracleClient.OracleType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.ODBC
                        Param.OdbcDataType = System.Enum.Parse(GetType(Odbc.OdbcType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        Param.OleDbDataType = System.Enum.Parse(GetType(OleDb.OleDbType), SPRow.DataType, True)
                End Select

                If Not SPRow.IsNetDataTypeNull Then
                    Param.NetDataType = SPRow.NetDataType
                End If

                'Keep tract of the size for the correesponding data type 
                If Not SPRow.IsSizeNull Then
                    Param.Size = SPRow.Size
                End If

                If SPRow.Name.IndexOf(":p", 0) > -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 2)
                ElseIf SPRow.Name.IndexOf("@", 0) <> -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 1)
                Else
                    Param.SourceColumn = SPRow.Name
                End If
                Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ParameterList.Add(Param)
                Param = Nothing

            Next
        End If


    End Sub

    ''' <summary>
    ''' Same conversion for the delete command. The parameters from GetDeleteParameters end up with
    ''' a Nothing value unless they are SQL Server UniqueIdentifier parameters.
    ''' </summary>
    Private Sub LoadDeleteParamtersCollection()
        Dim Param As ParameterManager
        Dim SPRow As SPParameters.ParameterTableRow

        If DeleteParameterDataset IsNot Nothing AndAlso DeleteParameterDataset.ParameterTable.Rows.Count > 0 Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ParameterList.Clear()
            For Each SPRow In DeleteParameterDataset.ParameterTable.Rows

                Param = New ParameterManager
                Param.Direction = System.Enum.Parse(GetType(ParameterDirection), SPRow.Direction, True)

                Param.Name = SPRow.Name
                Param.Value = Nothing

                'Get the data type
                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        Param.SqlDataType = System.Enum.Parse(GetType(SqlDbType), SPRow.DataType, True)
                        'So any update command me was created form the SQL Server table will have the primary key of Guid
                        'Generate a value for the key so that we do not have a prompt for that field when the update program is being designed
                        If Param.SqlDataType = SqlDbType.UniqueIdentifier Then
                            Param.Value = Guid.NewGuid
                        End If
                    Case EnumerationManager.ProviderType.Oracle
                        Param.OracleDataType = System.Enum.Parse(GetType(OracleClient.OracleType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.ODBC
                        Param.OdbcDataType = System.Enum.Parse(GetType(Odbc.OdbcType), SPRow.DataType, True)
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        Param.OleDbDataType = System.Enum.Parse(GetType(OleDb.OleDbType), SPRow.DataType, True)
                End Select


                'Keep tract of the .Net data type for the corresponding .net type  Specified above. It will be 
                '  used when we generat the final code
                If Not SPRow.IsNetDataTypeNull Then
                    Param.NetDataType = SPRow.NetDataType
                End If

                'Keep tract of the size for the correesponding data type 
                If Not SPRow.IsSizeNull Then
                    Param.Size = SPRow.Size
                End If


                If SPRow.Name.IndexOf(":p", 0) > -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 2)
                ElseIf SPRow.Name.IndexOf("@", 0) <> -1 Then
                    Param.SourceColumn = SPRow.Name.Remove(0, 1)
                Else
                    Param.SourceColumn = SPRow.Name
                End If
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ParameterList.Add(Param)
                Param = Nothing

            Next

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds SearchCommand.ParameterList and, for a table command, regenerates its text. In
    ''' table mode only rows with an operator become parameters, and a missing AND/OR becomes "AND".
    ''' For a procedure or SQL text, every row is kept without an operator or connector.
    ''' </summary>
    Private Sub LoadSearchParamtersCollection()
        Dim Param As ParameterManager = Nothing
        Dim SPRow As SPParameters.ParameterTableRow

        If SearchParameterDataset IsNot Nothing AndAlso SearchParameterDataset.ParameterTable.Rows.Count > 0 Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Clear()

            For Each SPRow In SearchParameterDataset.ParameterTable.Rows
                'If the Command is a table, then just save the parameters for which an operator is specified
                If Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table Then
                    ' A row whose operator cell was left empty is skipped entirely, so its column
                    ' does not appear in the Where clause.
                    If Not SPRow.Is_OperatorNull Then
                        Param = New ParameterManager
                        Param.Direction = System.Enum.Parse(GetType(ParameterDirection), SPRow.Direction, True)
                        Param.Name = SPRow.Name
                        Param.Op = SPRow._Operator
                        If Not SPRow.IsAndOrNull Then
                            Param.AndOr = SPRow.AndOr
                        Else
                            Param.AndOr = "AND"
                        End If

                        ' Placeholder values follow the same rules as in
                        ' LoadSelectParamtersCollection.
                        If SPRow.Direction <> "ReturnValue" _
                        AndAlso SPRow.Direction <> "Output" _
                        AndAlso SPRow.Direction <> "ReturnValue" _
                        AndAlso SPRow.Direction <> "Output" Then
                            If Not SPRow.IsValueNull Then
                                Param.Value = SPRow.Value
                            ElseIf SPRow.NetDataType.Contains("String") Then
                                Param.Value = " "
                            ElseIf SPRow.NetDataType.Contains("DateTime") Then
                                Param.Value = Date.Today
                            ElseIf SPRow.NetDataType.Contains("Guid") Then
                                Param.Value = Guid.NewGuid()
                            Else
                                Param.Value = "0"
                            End If
                        End If

                        Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                            Case EnumerationManager.ProviderType.SQLServer
                                Param.SqlDataType = System.Enum.Parse(GetType(SqlDbType), SPRow.DataType, True)
                            Case EnumerationManager.ProviderType.Oracle
                                Param.OracleDataType = System.Enum.Parse(GetType(OracleClient.OracleType), SPRow.DataType, True)
                            Case EnumerationManager.ProviderType.ODBC
                                Param.OdbcDataType = System.Enum.Parse(GetType(Odbc.OdbcType), SPRow.DataType, True)
                            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                                Param.OleDbDataType = System.Enum.Parse(GetType(OleDb.OleDbType), SPRow.DataType, True)
                        End Select

                        'Keep tract of the .Net data type for the corresponding .net type  Specified above. It will be 
                        '  used when we generat the final code
                        If Not SPRow.IsNetDataTypeNull Then
                            Param.NetDataType = SPRow.NetDataType
                        End If

                        'Keep tract of the size for the correesponding data type 
                        If Not SPRow.IsSizeNull Then
                            Param.Size = SPRow.Size
                        End If

                        If SPRow.Name.IndexOf(":p", 0) > -1 Then
                            Param.SourceColumn = SPRow.Name.Remove(0, 2)
                        ElseIf SPRow.Name.IndexOf("@", 0) <> -1 Then
                            Param.SourceColumn = SPRow.Name.Remove(0, 1)
                        Else
                            Param.SourceColumn = SPRow.Name
                        End If
                        Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Add(Param)
                        Param = Nothing
                    End If
                Else
                    ' Non-table search commands keep every row, as their parameters are fixed by
                    ' the procedure or the SQL text.
                    Param = New ParameterManager
                    Param.Direction = System.Enum.Parse(GetType(ParameterDirection), SPRow.Direction, True)
                    Param.Name = SPRow.Name
                    If SPRow.Direction <> "ReturnValue" _
                            AndAlso SPRow.Direction <> "Output" _
                            AndAlso SPRow.Direction <> "ReturnValue" _
                            AndAlso SPRow.Direction <> "Output" Then
                        If Not SPRow.IsValueNull Then
                            Param.Value = SPRow.Value
                        ElseIf SPRow.NetDataType.Contains("String") Then
                            Param.Value = " "
                        ElseIf SPRow.NetDataType.Contains("DateTime") Then
                            Param.Value = Date.Today
                        ElseIf SPRow.NetDataType.Contains("Guid") Then
                            Param.Value = Guid.NewGuid()
                        Else
                            Param.Value = "0"
                        End If
                    End If

                    Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.SQLServer
                            Param.SqlDataType = System.Enum.Parse(GetType(SqlDbType), SPRow.DataType, True)
                        Case EnumerationManager.ProviderType.Oracle
                            Param.OracleDataType = System.Enum.Parse(GetType(OracleClient.OracleType), SPRow.DataType, True)
                        Case EnumerationManager.ProviderType.ODBC
                            Param.OdbcDataType = System.Enum.Parse(GetType(Odbc.OdbcType), SPRow.DataType, True)
                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                            Param.OleDbDataType = System.Enum.Parse(GetType(OleDb.OleDbType), SPRow.DataType, True)
                    End Select

                    'Keep tract of the .Net data type for the corresponding .net type  Specified above. It will be 
                    '  used when we generat the final code
                    If Not SPRow.IsNetDataTypeNull Then
                        Param.NetDataType = SPRow.NetDataType
                    End If

                    'Keep tract of the size for the correesponding data type 
                    If Not SPRow.IsSizeNull Then
                        Param.Size = SPRow.Size
                    End If

                    If SPRow.Name.IndexOf(":p", 0) > -1 Then
                        Param.SourceColumn = SPRow.Name.Remove(0, 2)
                    ElseIf SPRow.Name.IndexOf("@", 0) <> -1 Then
                        Param.SourceColumn = SPRow.Name.Remove(0, 1)
                    Else
                        Param.SourceColumn = SPRow.Name
                    End If
                    Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Add(Param)
                    Param = Nothing

                End If
            Next

        End If
        ' Builds the Where clause as "column operator name" for each parameter, with ODBC using a
        ' positional "?" instead of the name. The connector after a parameter is that parameter's
        ' own AND/OR, and the last parameter's connector is never used. For example, ID with "="
        ' and AND followed by Name with "LIKE" gives " Where ID = @ID AND Name LIKE @Name" on SQL
        ' Server.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table AndAlso Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Count > 0 Then
            Dim index As Int32
            ' The builder starts with a leading space, so it can be appended straight after the
            ' base search text.
            Dim CriteriaParameters As New StringBuilder(" Where ")
            For Each Param In Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList
                ' index counts parameters from 1, so the test below is false only for the last
                ' parameter, which gets no trailing connector.
                index = index + 1
                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        CriteriaParameters.Append(Param.SourceColumn & " " & Param.Op & " " & Param.Name)
                    Case EnumerationManager.ProviderType.Oracle
                        CriteriaParameters.Append(Param.SourceColumn & " " & Param.Op & " " & Param.Name)
                    Case EnumerationManager.ProviderType.ODBC
                        CriteriaParameters.Append(Param.SourceColumn & " " & Param.Op & " " & "?")
                    Case Else
                        CriteriaParameters.Append(Param.SourceColumn & " " & Param.Op & " " & Param.Name)
                End Select

                If index < Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Count Then
                    CriteriaParameters.Append(" " & Param.AndOr & " ")
                End If

            Next
            ' The text is rebuilt from GetSearchCommandText each time rather than appended to the
            ' current CommandText. When no row has an operator, the ElseIf below resets
            ' CommandText to the text without criteria.
            Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = Program.CommandBuilderInstance.GetSearchCommandText() & CriteriaParameters.ToString
        ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = Program.CommandBuilderInstance.GetSearchCommandText()
        End If
    End Sub

    ''' <summary>
    ''' Runs the select command against the database and rebuilds SelectCommand.ColumList from the
    ''' result schema; table commands return at once. A stored procedure is run by ObjectName and
    ''' any other type by its CommandText. The parameters sent are those just written to
    ''' SelectCommand.ParameterList, which is why btnNext_Click calls LoadSelectParamtersCollection
    ''' first.
    ''' </summary>
    Private Sub GenerateSPColumns()
        Dim SpNmae As String

        If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
            Exit Sub
        ElseIf Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
            SpNmae = Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName
        Else
            SpNmae = Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText
        End If

        Dim IsPrimaryKey As Boolean = False

        'Execute the stored procedure to get the column information from the meta data
        'Create a column managers collection from the column information
        'We need to provide the column informatio to save in the model when we create
        'the methods to execure this proc

        Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Clear()

        ' The column list has already been cleared. If the query fails below, the select command
        ' is left with no columns, or only those added before the failure.
        Select Case Program.ConnectionBuilderInstance.Connection.Provider

            Case EnumerationManager.ProviderType.SQLServer
                Dim Connection1 As SqlClient.SqlConnection
                Connection1 = New SqlClient.SqlConnection
                Try
                    Me.Cursor = Cursors.WaitCursor

                    Connection1.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    Connection1.Open()

                    Dim cmd As SqlClient.SqlCommand
                    ' SpNmae holds either the procedure name or the full SQL text, depending on
                    ' the command type chosen above.
                    cmd = New SqlClient.SqlCommand(SpNmae, Connection1)

                    Dim Param As ParameterManager
                    For Each Param In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        ' Each saved ParameterManager is turned into a provider parameter by
                        ' UtilityManager.GetDBParameter, so the placeholder values chosen earlier
                        ' are sent with the query.
                        cmd.Parameters.Add(UtilityManager.GetDBParameter(Param))
                    Next


                    If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    Else
                        cmd.CommandType = CommandType.Text
                    End If
                    Dim reader As SqlClient.SqlDataReader

                    ' The command is executed, but only the result schema is kept: the reader is
                    ' closed right after GetSchemaTable.
                    reader = cmd.ExecuteReader()

                    Dim ColTable As DataTable
                    ColTable = reader.GetSchemaTable
                    reader.Close()
                    Connection1.Close()

                    Dim TempColumn As ColumnManager
                    Dim Row As DataRow

                    For Each Row In ColTable.Rows
                        TempColumn = New ColumnManager
                        TempColumn.ColumnName = Row("ColumnName").ToString
                        ' ProviderType from the schema table is cast to SqlDbType. Every column is
                        ' marked selected, and marked as a key when SchemaManager.IsPrimaryKey
                        ' reports so for its name.
                        TempColumn.SqlDataType = CType(Row("ProviderType"), SqlDbType)

                        ' Here an exception from IsPrimaryKey reaches the outer Catch and ends the
                        ' loop. The Oracle, ODBC and OLE DB branches instead catch it and treat
                        ' the column as not a key.
                        If SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString) Then
                            TempColumn.IsPrimaryKey = True
                        End If
                        TempColumn.IsSelected = True
                        Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(TempColumn)

                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    ' Closes the connection when an exception left it open before the explicit
                    ' Close above.
                    If Connection1.State = ConnectionState.Open Then
                        Connection1.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle
                Dim Connection1 As OracleClient.OracleConnection
                Connection1 = New OracleClient.OracleConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    Connection1.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    Connection1.Open()

                    Dim cmd As OracleClient.OracleCommand
                    cmd = New OracleClient.OracleCommand(SpNmae, Connection1)

                    Dim Param As ParameterManager
                    For Each Param In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(UtilityManager.GetDBParameter(Param))
                    Next

                    If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    Else
                        cmd.CommandType = CommandType.Text
                    End If

                    Dim reader As OracleClient.OracleDataReader
                    reader = cmd.ExecuteReader()

                    Dim ColTable As DataTable
                    ColTable = reader.GetSchemaTable
                    reader.Close()
                    Connection1.Close()

                    Dim TempColumn As ColumnManager
                    Dim Row As DataRow

                    For Each Row In ColTable.Rows
                        TempColumn = New ColumnManager
                        TempColumn.ColumnName = Row("ColumnName").ToString
                        ' Oracle columns record an OracleType cast from ProviderType rather than a
                        ' SqlDbType.
                        TempColumn.OracleDataType = CType(Row("ProviderType"), OracleClient.OracleType)

                        Try
                            ' IsPrimaryKey is declared once for the method but assigned on every
                            ' iteration, including the Catch path, so no value carries over from
                            ' the previous column.
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString)
                        Catch
                            IsPrimaryKey = False
                        End Try

                        If IsPrimaryKey Then
                            TempColumn.IsPrimaryKey = True
                        End If
                        TempColumn.IsSelected = True
                        Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(TempColumn)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally

                    If Connection1.State = ConnectionState.Open Then
                        Connection1.Close()
                    End If

                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC
                'Use the Data provider/Reader specified in the connection string
                Dim Connection1 As Odbc.OdbcConnection
                Connection1 = New Odbc.OdbcConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    Connection1.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    Connection1.Open()

                    Dim cmd As Odbc.OdbcCommand
                    cmd = New Odbc.OdbcCommand(SpNmae, Connection1)


                    Dim Param As ParameterManager
                    For Each Param In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(UtilityManager.GetDBParameter(Param))
                    Next

                    If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    Else
                        cmd.CommandType = CommandType.Text
                    End If

                    Dim reader As Odbc.OdbcDataReader
                    reader = cmd.ExecuteReader()

                    Dim ColTable As DataTable
                    ColTable = reader.GetSchemaTable
                    reader.Close()
                    Connection1.Close()

                    Dim TempColumn As ColumnManager
                    Dim Row As DataRow

                    For Each Row In ColTable.Rows
                        TempColumn = New ColumnManager
                        TempColumn.ColumnName = Row("ColumnName").ToString
                        ' ODBC columns record an OdbcType cast from ProviderType.
                        TempColumn.OdbcDataType = CType(Row("ProviderType"), Odbc.OdbcType)

                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString)
                        Catch
                            IsPrimaryKey = False
                        End Try


                        If IsPrimaryKey Then
                            TempColumn.IsPrimaryKey = True
                        End If

                        TempColumn.IsSelected = True
                        Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(TempColumn)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If Connection1.State = ConnectionState.Open Then
                        Connection1.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                'Use the Data provider/Reader specified in the connection string
                Dim Connection1 As OleDb.OleDbConnection
                Connection1 = New OleDb.OleDbConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    Connection1.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    Connection1.Open()

                    Dim cmd As OleDb.OleDbCommand
                    cmd = New OleDb.OleDbCommand(SpNmae, Connection1)

                    Dim Param As ParameterManager
                    For Each Param In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(UtilityManager.GetDBParameter(Param))
                    Next
                    If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    Else
                        cmd.CommandType = CommandType.Text
                    End If
                    Dim reader As OleDb.OleDbDataReader
                    reader = cmd.ExecuteReader()

                    Dim ColTable As DataTable
                    ColTable = reader.GetSchemaTable
                    reader.Close()
                    Connection1.Close()

                    Dim TempColumn As ColumnManager
                    Dim Row As DataRow

                    For Each Row In ColTable.Rows
                        TempColumn = New ColumnManager
                        TempColumn.ColumnName = Row("ColumnName").ToString
                        ' OLE DB and Access columns record an OleDbType cast from ProviderType.
                        TempColumn.OleDbDataType = CType(Row("ProviderType"), OleDb.OleDbType)

                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString)
                        Catch
                            IsPrimaryKey = False
                        End Try

                        If IsPrimaryKey Then
                            TempColumn.IsPrimaryKey = True
                        End If

                        TempColumn.IsSelected = True
                        Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(TempColumn)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If Connection1.State = ConnectionState.Open Then
                        Connection1.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

        End Select
    End Sub



    ''' <summary>
    ''' Closes the whole connection builder after confirmation. Nothing on this form is written to
    ''' the data source first.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes every grid back to the data source and moves on to the mapping step. Select
    ''' parameters go first because GenerateSPColumns executes the select command with them; search
    ''' comes next, and its Where clause uses CommandBuilderInstance.GetSearchCommandText. The
    ''' insert, update and delete lists are optional. An exception at any step is shown and this
    ''' form stays visible, since Hide comes after all of them.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            'Populate the search criteria parameters with the selected criteria fields

            LoadSelectParamtersCollection()
            LoadSearchParamtersCollection()
            GenerateSPColumns()
            If Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand IsNot Nothing Then
                LoadInsertParamtersCollection()
            End If
            If Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand IsNot Nothing Then
                LoadUpdateParamtersCollection()
            End If

            If Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand IsNot Nothing Then
                LoadDeleteParamtersCollection()
            End If


            ' The mapping form is created once and reused. GenrerateMappings runs on every Next,
            ' so it sees the parameter and column lists just written.
            If Program.BLMappingBuilderInstance Is Nothing Then
                Program.BLMappingBuilderInstance = New BLMappingBuilderForm()
            End If

            Me.Hide()
            Program.BLMappingBuilderInstance.GenrerateMappings()
            Program.BLMappingBuilderInstance.TopMost = True
            Program.BLMappingBuilderInstance.Show()
            Program.BLMappingBuilderInstance.BringToFront()


        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try


    End Sub

    'Fill the parameters collction from the text
    'we will take all the words after @ till the next space, comma or closing parenthesis. So let us hope the column has no
    'space in the name
    'This need to be changed for the providers if need be
    Private Sub GetSqlParameters(ByVal ParameterDataset As SPParameters, ByVal Sql As String)
        ' Each row gets only a Name and Input direction; type, size and value are left for the
        ' grid. In "where ID = @ID and", the "@" is found at 11 and the next space at 14, so
        ' Substring(11, 3) gives "@ID" and the next search starts at 12.
        Dim index As Integer = 0
        Dim LastIndex As Integer
        Dim FirstIndex As Integer
        Dim EndIndex As Integer
        Dim TempString As String
        ' Collects every "@" name in the SQL text, each running up to the next space, comma,
        ' closing parenthesis or the end of the text. For example, "where ID = @ID and Name = @Name" gives "@ID" and "@Name". Once
        ' no further "@" is found, the remaining iterations do nothing.
        For index = 0 To Sql.Length
            ' Searching from LastIndex + 1 moves past the "@" just taken, so each occurrence is
            ' read once.
            FirstIndex = Sql.IndexOf("@", LastIndex + 1)
            If FirstIndex <> -1 Then
                LastIndex = FirstIndex
                ' A space, a comma or a closing parenthesis ends a name. A
                ' name used twice in the text adds two rows.
                EndIndex = Sql.IndexOfAny(New Char() {" "c, ","c, ")"c}, FirstIndex)
                If EndIndex <> -1 Then
                    TempString = Sql.Substring(FirstIndex, EndIndex - FirstIndex)
                Else
                    TempString = Sql.Substring(FirstIndex, Sql.Length - FirstIndex)
                End If

                Dim SpRow As SPParameters.ParameterTableRow
                SpRow = ParameterDataset.ParameterTable.NewParameterTableRow
                SpRow.Name = TempString
                SpRow.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(SpRow)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Marks the form as loaded, which stops later SetupParamersGrid calls from copying the saved
    ''' search operators over what the user has entered.
    ''' </summary>
    Private Sub ParameterBuilderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Loaded = True

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub
End Class
