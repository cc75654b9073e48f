' Represents one order row as an editable CSLA business object that tracks changes, validates
' field lengths and values, and gates each data operation by role. Shared factory methods check
' the caller's roles first, then hand a Criteria or a new instance to DataPortal, which calls the
' matching DataPortal_ method to read or write through DLOrders. Every property accessor checks
' per-property access, and each setter that changes a field calls PropertyHasChanged, which reruns
' the rule registered for that property in AddBusinessRules. Because the constructor marks the
' object as a child, a parent can also persist it through the Friend Insert, Update and Delete
' methods.
Imports Csla
Imports Csla.Data
Imports Csla.Validation
Imports FenteDor.Services
Imports System.Security.Principal
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

<Serializable()> Public Class BLOrders
    Inherits BusinessBase(Of BLOrders)

    ''' <summary>
    ''' Each field mirrors one order column. On a new object, numbers start at 0 and dates at
    ''' DateTime.MinValue until they are fetched or set. The strings start empty, so the comparisons
    ''' and length rules never see Nothing.
    ''' </summary>
    Private mOrderID As Int32
    Private mCustomerID As String = String.Empty
    Private mEmployeeID As Int32
    Private mOrderDate As DateTime
    Private mRequiredDate As DateTime
    Private mShippedDate As DateTime
    Private mShipVia As Int32
    Private mFreight As Decimal
    Private mShipName As String = String.Empty
    Private mShipAddress As String = String.Empty
    Private mShipCity As String = String.Empty
    Private mShipRegion As String = String.Empty
    Private mShipPostalCode As String = String.Empty
    Private mShipCountry As String = String.Empty

#Region "Acessors"

    Public Property OrderID() As Int32
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            ' CanReadProperty works out the property name from the call stack, which is why every
            ' accessor carries NoInlining. Passing True makes it throw on a denied read instead of
            ' returning False.
            CanReadProperty(True)
            Return mOrderID
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As Int32)
            CanWriteProperty(True)
            ' The equality test means that assigning the value already held does not mark the
            ' object dirty, rerun rules or raise a change notice.
            If Not mOrderID = value Then
                mOrderID = value
                ' PropertyHasChanged also takes the property name from its caller. It marks the
                ' object dirty, reruns the rules registered under "OrderID" and raises the
                ' property-changed notification used by bound controls.
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property CustomerID() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mCustomerID
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            ' VB's string <> treats Nothing and "" as equal, so assigning Nothing while the field
            ' holds "" is ignored and the field stays "". Unlike OrderID, this setter has no Not
            ' wrapper, but the comparison has the same effect.
            If mCustomerID <> Value Then
                mCustomerID = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property EmployeeID() As Int32
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mEmployeeID
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As Int32)
            CanWriteProperty(True)
            If Not mEmployeeID = value Then
                mEmployeeID = value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property OrderDate() As DateTime
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mOrderDate
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As DateTime)
            CanWriteProperty(True)
            ' DateTime comparison is exact to the tick, so a value that differs only in its time
            ' part still counts as a change and marks the object dirty.
            If mOrderDate <> Value Then
                mOrderDate = value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property RequiredDate() As DateTime
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mRequiredDate
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As DateTime)
            CanWriteProperty(True)
            If mRequiredDate <> Value Then
                mRequiredDate = value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property ShippedDate() As DateTime
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShippedDate
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As DateTime)
            CanWriteProperty(True)
            If mShippedDate <> Value Then
                mShippedDate = value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property ShipVia() As Int32
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipVia
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As Int32)
            CanWriteProperty(True)
            If Not mShipVia = value Then
                mShipVia = value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property Freight() As Decimal
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mFreight
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal value As Decimal)
            CanWriteProperty(True)
            If mFreight <> Value Then
                mFreight = value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property ShipName() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipName
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mShipName <> Value Then
                mShipName = Value
                PropertyHasChanged()
            End If
        End Set
    End Property


    Public Property ShipAddress() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipAddress
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mShipAddress <> Value Then
                mShipAddress = Value
                PropertyHasChanged()
            End If
        End Set
    End Property


    Public Property ShipCity() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipCity
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mShipCity <> Value Then
                mShipCity = Value
                PropertyHasChanged()
            End If
        End Set
    End Property


    Public Property ShipRegion() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipRegion
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mShipRegion <> Value Then
                mShipRegion = Value
                PropertyHasChanged()
            End If
        End Set
    End Property


    Public Property ShipPostalCode() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipPostalCode
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mShipPostalCode <> Value Then
                mShipPostalCode = Value
                PropertyHasChanged()
            End If
        End Set
    End Property


    Public Property ShipCountry() As String
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mShipCountry
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mShipCountry <> Value Then
                mShipCountry = Value
                PropertyHasChanged()
            End If
        End Set
    End Property


#End Region

#Region "Validation Rules"

    ''' <summary>
    ''' This simply passes through to the base, so validity comes only from the broken-rule list
    ''' built by the rules below.
    ''' </summary>
    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            Return MyBase.IsValid
        End Get
    End Property

    ''' <summary>
    ''' This simply passes through to the base, so dirtiness comes only from PropertyHasChanged and
    ''' the Mark calls in the data methods.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty As Boolean
        Get
            Return MyBase.IsDirty
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        ' The base class uses this value as the object's identity, so two instances with the same
        ' OrderID are treated as the same object.
        Return mOrderID
    End Function

    ''' <summary>
    ''' Each rule is keyed by a property-name string, which must match the property exactly for
    ''' PropertyHasChanged to find it. For example, setting ShipCity reruns only ValidateShipCity. A
    ''' misspelt key would leave that rule to run only on a full CheckRules.
    ''' </summary>
    Protected Overrides Sub AddBusinessRules()

        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateOrderID, "OrderID")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateCustomerID, "CustomerID")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateEmployeeID, "EmployeeID")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateOrderDate, "OrderDate")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateRequiredDate, "RequiredDate")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShippedDate, "ShippedDate")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipVia, "ShipVia")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateFreight, "Freight")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipName, "ShipName")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipAddress, "ShipAddress")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipCity, "ShipCity")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipRegion, "ShipRegion")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipPostalCode, "ShipPostalCode")
        ValidationRules.AddRule(Of BLOrders)(AddressOf ValidateShipCountry, "ShipCountry")
    End Sub


    ''' <summary>
    ''' Each rule has the same shape. Returning False with e.Description set adds a broken rule
    ''' under the registered property, so IsValid becomes False. Returning True clears it.
    ''' </summary>
    Private Shared Function ValidateOrderID(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsNumeric(target.mOrderID) Then
            e.Description = "OrderID must be numeric value"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateCustomerID(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        ' The pass or fail decision belongs to ValidationManager.IsMaxLength with a limit of 5.
        ' The message text does not decide the outcome.
        If Not ValidationManager.IsMaxLength(target.mCustomerID, 5) Then
            e.Description = "CustomerID column length must be less  5"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateEmployeeID(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsNumeric(target.mEmployeeID) Then
            e.Description = "EmployeeID must be numeric value"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateOrderDate(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        ' The check runs on the DateTime's ToString text, so it sees whatever the current culture
        ' prints. An unset field is still a DateTime, printed as DateTime.MinValue.
        If Not ValidationManager.IsDate(target.mOrderDate.ToString) Then
            e.Description = "OrderDate must be a date"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateRequiredDate(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsDate(target.mRequiredDate.ToString) Then
            e.Description = "RequiredDate must be a date"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShippedDate(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        ' ShippedDate is checked like the other dates. After a fetch, a database null arrives here
        ' as DateTime.MinValue because of the SafeDataReader in DataPortal_Fetch.
        If Not ValidationManager.IsDate(target.mShippedDate.ToString) Then
            e.Description = "ShippedDate must be a date"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShipVia(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsNumeric(target.mShipVia) Then
            e.Description = "ShipVia must be numeric value"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateFreight(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        ' This rule accepts every Freight value, including zero and negatives, so Freight never
        ' adds a broken rule.
        Return True
    End Function

    Private Shared Function ValidateShipName(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        ' The length limits across the ShipName, ShipAddress, ShipCity, ShipRegion, ShipPostalCode
        ' and ShipCountry rules are 40, 60, 15, 15, 10 and 15. Changing a limit means editing both
        ' the number and its message.
        If Not ValidationManager.IsMaxLength(target.mShipName, 40) Then
            e.Description = "ShipName column length must be less  40"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShipAddress(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mShipAddress, 60) Then
            e.Description = "ShipAddress column length must be less  60"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShipCity(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mShipCity, 15) Then
            e.Description = "ShipCity column length must be less  15"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShipRegion(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mShipRegion, 15) Then
            e.Description = "ShipRegion column length must be less  15"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShipPostalCode(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mShipPostalCode, 10) Then
            e.Description = "ShipPostalCode column length must be less  10"
            Return False
        End If
        Return True
    End Function

    Private Shared Function ValidateShipCountry(Of T As BLOrders)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mShipCountry, 15) Then
            e.Description = "ShipCountry column length must be less  15"
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Authorization Rules"

    ''' <summary>
    ''' No per-property roles are registered here. The CanReadProperty and CanWriteProperty calls in
    ''' the accessors therefore have no roles to deny against.
    ''' </summary>
    Protected Overrides Sub AddAuthorizationRules()
    End Sub

    Public Shared Function CanAddObject() As Boolean
        ' Adding, editing and deleting all require the "DATENT" role on the current CSLA user
        ' principal.
        If ApplicationContext.User.IsInRole("DATENT") Then Return True
        Return False
    End Function

    Public Shared Function CanEditObject() As Boolean
        If ApplicationContext.User.IsInRole("DATENT") Then Return True
        Return False
    End Function

    Public Shared Function CanDeleteObject() As Boolean
        If ApplicationContext.User.IsInRole("DATENT") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Reading also allows "BROWSE". For example, a user with only BROWSE can call GetRecord, but
    ''' NewRecord, DeleteRecord and Save throw a SecurityException.
    ''' </summary>
    Public Shared Function CanGetObject() As Boolean
        If ApplicationContext.User.IsInRole("DATENT") Then Return True
        If ApplicationContext.User.IsInRole("BROWSE") Then Return True
        Return False
    End Function

#End Region

#Region "Data Access"

    ''' <summary>
    ''' Criteria carries only the key. It is serializable so DataPortal can pass it to wherever
    ''' DataPortal_Fetch or DataPortal_Delete runs.
    ''' </summary>
    <Serializable()> _
        Private Class Criteria
        Private mOrderID As Int32

        Public ReadOnly Property OrderID() As Int32
            Get
                Return mOrderID
            End Get
        End Property
        Public Sub New(ByVal OrderID As Int32)
            mOrderID = OrderID
        End Sub
    End Class

    Public Shared Function NewRecord() As BLOrders
        If Not CanAddObject() Then
            Throw New System.Security.SecurityException("User not authorized to add data")
        End If
        ' DataPortal.Create builds an instance and invokes DataPortal_Create on it, so a new
        ' record comes back with its rules already evaluated.
        Return DataPortal.Create(Of BLOrders)()
    End Function

    Public Shared Function GetRecord(ByVal OrderID As Int32) As BLOrders
        If Not CanGetObject() Then
            Throw New System.Security.SecurityException("User not authorized to view a data")
        End If
        ' DataPortal.Fetch routes the Criteria to DataPortal_Fetch. An unknown OrderID surfaces as
        ' that method's ArgumentException.
        Return DataPortal.Fetch(Of BLOrders)(New Criteria(OrderID))
    End Function

    Public Shared Sub DeleteRecord(ByVal OrderID As Int32)
        If Not CanDeleteObject() Then
            Throw New System.Security.SecurityException("User not authorized to delete data")
        End If
        ' This deletes by key straight through DataPortal_Delete, without loading the order first.
        DataPortal.Delete(New Criteria(OrderID))
    End Sub

    Public Overrides Function Save() As BLOrders
        ' The checks run in order, and the first failing one throws. A deleted object needs delete
        ' rights and a new one needs add rights. Any object that passes the first two checks must
        ' still pass CanEditObject.
        If IsDeleted AndAlso Not CanDeleteObject Then
            Throw New System.Security.SecurityException("User not authorized to delete data")
        ElseIf IsNew AndAlso Not CanAddObject() Then
            Throw New System.Security.SecurityException("User not authorized to add data")
        ElseIf Not CanEditObject() Then
            Throw New System.Security.SecurityException("User not authorized to update data")
        End If

        ' Persistence itself is left to the base Save, which picks insert, update or delete from
        ' the object's new and deleted state.
        Return MyBase.Save()

    End Function

#End Region

#Region " Constructors "

    ''' <summary>
    ''' MarkAsChild gives the object child status. That status is what lets a parent drive the
    ''' Friend Insert, Update and Delete methods below.
    ''' </summary>
    Public Sub New()
        ' Used by DataPortal to initialize the object before setting its properties.
        MarkAsChild()
    End Sub

#End Region

    Private Sub DataPortal_Create()
        ' A new object keeps its initial field values. Running every rule now makes its broken
        ' rules visible before the user edits anything.
        ValidationRules.CheckRules()
    End Sub

    Private Sub DataPortal_Fetch(ByVal criteria As Criteria)
        ' SafeDataReader turns database nulls into defaults, such as "" for strings and
        ' DateTime.MinValue for dates. This keeps nullable columns from throwing here.
        Using dr As New SafeDataReader(DLOrders.GetSelectOneReader(criteria.OrderID))
            ' Only the first row is read. No row at all means the key does not exist.
            If Not dr.Read() Then
                Throw New ArgumentException("Order not found")
            End If
            With dr
                ' The fields are assigned directly rather than through the properties, so loading
                ' does not mark the object dirty or rerun rules.
                mOrderID = .GetInt32("OrderID")
                mCustomerID = .GetString("CustomerID")
                mEmployeeID = .GetInt32("EmployeeID")
                mOrderDate = .GetDateTime("OrderDate")
                mRequiredDate = .GetDateTime("RequiredDate")
                mShippedDate = .GetDateTime("ShippedDate")
                mShipVia = .GetInt32("ShipVia")
                mFreight = .GetDecimal("Freight")
                mShipName = .GetString("ShipName")
                mShipAddress = .GetString("ShipAddress")
                mShipCity = .GetString("ShipCity")
                mShipRegion = .GetString("ShipRegion")
                mShipPostalCode = .GetString("ShipPostalCode")
                mShipCountry = .GetString("ShipCountry")
            End With
        End Using
    End Sub

    Protected Overrides Sub DataPortal_Insert()
        ' The insert sends the in-memory OrderID as the first argument, so whatever OrderID holds
        ' is what gets written.
        DLOrders.InsertRecord(mOrderID, mCustomerID, mEmployeeID, mOrderDate, mRequiredDate, mShippedDate, mShipVia, mFreight, mShipName, mShipAddress, mShipCity, mShipRegion, mShipPostalCode, mShipCountry)
    End Sub

    Friend Sub Insert()
        DLOrders.InsertRecord(mOrderID, mCustomerID, mEmployeeID, mOrderDate, mRequiredDate, mShippedDate, mShipVia, mFreight, mShipName, mShipAddress, mShipCity, mShipRegion, mShipPostalCode, mShipCountry)
        ' Stored now, so the parent's next save updates it instead of inserting it again.
        MarkOld()
    End Sub

    Protected Overrides Sub DataPortal_Update()
        ' For updates, OrderID goes last, after the other columns. This order must match
        ' DLOrders.UpdateRecord's parameters, and OrderID selects the row rather than changing it.
        DLOrders.UpdateRecord(mCustomerID, mEmployeeID, mOrderDate, mRequiredDate, mShippedDate, mShipVia, mFreight, mShipName, mShipAddress, mShipCity, mShipRegion, mShipPostalCode, mShipCountry, mOrderID)
    End Sub

    Friend Sub Update()
        DLOrders.UpdateRecord(mCustomerID, mEmployeeID, mOrderDate, mRequiredDate, mShippedDate, mShipVia, mFreight, mShipName, mShipAddress, mShipCity, mShipRegion, mShipPostalCode, mShipCountry, mOrderID)
        ' MarkOld clears the new and dirty flags after the write, so the object reports no pending
        ' changes.
        MarkOld()
    End Sub

    Private Sub DataPortal_Delete(ByVal criteria As Criteria)
        ' Only the key from Criteria is used, since no object state is loaded for a shared delete.
        DLOrders.DeleteRecord(criteria.OrderID)
    End Sub

    Friend Sub Delete()
        ' This removes the row but leaves the object's flags unchanged, so any follow-up state
        ' handling is up to the caller.
        DLOrders.DeleteRecord(mOrderID)
    End Sub

End Class
