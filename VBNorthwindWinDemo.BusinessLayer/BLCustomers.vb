' Represents one customer record as a CSLA editable business object that owns a collection of that
' customer's orders. Callers go through the shared factory methods NewRecord, GetRecord and
' DeleteRecord, or through Save. Each of these first checks the current user's roles, then hands
' off to the CSLA DataPortal, which calls back into the matching DataPortal_ method in this class.
' Those methods read and write the customer row through DLCustomers and pass the orders on to
' CustomersOrdersCollection. Each string property runs the framework's read and write checks. When
' a value really changes, the property marks the object dirty and reruns the length rule
' registered for it in AddBusinessRules.
Imports Csla
Imports Csla.Data
Imports FenteDor.Services
Imports System.ComponentModel
Imports System.ComponentModel.DataObjectAttribute

''' <summary>
''' Marked Serializable so the data portal can move the whole object graph, orders included, between
''' client and server.
''' </summary>
<Serializable()> _
Public Class BLCustomers
    Inherits BusinessBase(Of BLCustomers)

#Region " Business Methods "

    ''' <summary>
    ''' Starts as an empty collection so OrdersCollection, IsValid and IsDirty have a collection to
    ''' work with before any data access. DataPortal_Create, DataPortal_Fetch and DataPortal_Delete
    ''' each replace it with a fresh or loaded collection.
    ''' </summary>
    Private mOrdersCollection As CustomersOrdersCollection = CustomersOrdersCollection.NewCollection()
    ''' <summary>
    ''' The backing fields start as empty strings, and DataPortal_Fetch overwrites them from the
    ''' database row. The validation rules read these fields directly rather than going through the
    ''' properties.
    ''' </summary>
    Private mCustomerID As String = String.Empty
    Private mCompanyName As String = String.Empty
    Private mContactName As String = String.Empty
    Private mContactTitle As String = String.Empty
    Private mAddress As String = String.Empty
    Private mCity As String = String.Empty
    Private mRegion As String = String.Empty
    Private mPostalCode As String = String.Empty
    Private mCountry As String = String.Empty
    Private mPhone As String = String.Empty
    Private mFax As String = String.Empty

    ''' <summary>
    ''' Every string property follows the same pattern. The accessors are marked NoInlining because
    ''' CSLA works out which property is being checked from the calling method. If inlining removed
    ''' that frame, the authorization lookup would see the wrong name.
    ''' </summary>
    Public Property CustomerID() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            ' Passing True makes the framework throw, rather than return False, when the current
            ' user may not read this property.
            CanReadProperty(True)
            Return mCustomerID
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            ' Same check for writing: an unauthorized write throws before the field is touched.
            CanWriteProperty(True)
            ' Assigning the value a field already holds changes nothing. The object is not marked
            ' dirty and the rules do not rerun, so binding the same text back from a form does not
            ' make the object look edited.
            If mCustomerID <> Value Then
                mCustomerID = Value
                ' PropertyHasChanged marks the object dirty, reruns the rules attached to this
                ' property name and raises change notification for data binding.
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property CompanyName() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mCompanyName
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mCompanyName <> Value Then
                mCompanyName = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property ContactName() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mContactName
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mContactName <> Value Then
                mContactName = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property ContactTitle() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mContactTitle
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mContactTitle <> Value Then
                mContactTitle = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property Address() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mAddress
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mAddress <> Value Then
                mAddress = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property City() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mCity
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mCity <> Value Then
                mCity = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property Region() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mRegion
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mRegion <> Value Then
                mRegion = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property PostalCode() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mPostalCode
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mPostalCode <> Value Then
                mPostalCode = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property Country() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mCountry
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mCountry <> Value Then
                mCountry = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property Phone() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mPhone
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mPhone <> Value Then
                mPhone = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    Public Property Fax() As String
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Get
            CanReadProperty(True)
            Return mFax
        End Get
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Set(ByVal Value As String)
            CanWriteProperty(True)
            If mFax <> Value Then
                mFax = Value
                PropertyHasChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers can edit the orders inside the collection but cannot swap out the
    ''' collection itself.
    ''' </summary>
    Public ReadOnly Property OrdersCollection() As CustomersOrdersCollection
        Get
            Return mOrdersCollection
        End Get
    End Property

    ''' <summary>
    ''' The customer counts as valid only when its own rules pass and the orders collection is valid
    ''' too. A single broken order rule therefore blocks saving the customer.
    ''' </summary>
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return MyBase.IsValid AndAlso OrdersCollection.IsValid
        End Get
    End Property

    ''' <summary>
    ''' The customer is dirty if either its own fields or any order changed. This lets Save proceed
    ''' when only orders were edited.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return MyBase.IsDirty OrElse OrdersCollection.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' The customer ID serves as the object's identity for the framework's equality checks, so two
    ''' instances with the same ID compare as the same customer.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return mCustomerID
    End Function

    ''' <summary>
    ''' Each rule is tied to a property name. PropertyHasChanged reruns only the rule for the
    ''' property that changed, and CheckRules runs them all.
    ''' </summary>
    Protected Overrides Sub AddBusinessRules()
        ValidationRules.AddRule(AddressOf ValidateCustomerID, "CustomerID")
        ValidationRules.AddRule(AddressOf ValidateCompanyName, "CompanyName")
        ValidationRules.AddRule(AddressOf ValidateContactName, "ContactName")
        ValidationRules.AddRule(AddressOf ValidateContactTitle, "ContactTitle")
        ValidationRules.AddRule(AddressOf ValidateAddress, "Address")
        ValidationRules.AddRule(AddressOf ValidateCity, "City")
        ValidationRules.AddRule(AddressOf ValidateRegion, "Region")
        ValidationRules.AddRule(AddressOf ValidatePostalCode, "PostalCode")
        ValidationRules.AddRule(AddressOf ValidateCountry, "Country")
        ValidationRules.AddRule(AddressOf ValidatePhone, "Phone")
        ValidationRules.AddRule(AddressOf ValidateFax, "Fax")
    End Sub

    ''' <summary>
    ''' All eleven rules share this shape. The rule returns False and sets e.Description when
    ''' ValidationManager.IsMaxLength rejects the field for its limit, and that description becomes
    ''' the broken-rule text. The limits differ per field, for example 5 for CustomerID, 40 for
    ''' CompanyName and 24 for Phone and Fax.
    ''' </summary>
    Private Shared Function ValidateCustomerID(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mCustomerID, 5) Then
            e.Description = "CustomerID column length must be less  5"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateCompanyName(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mCompanyName, 40) Then
            e.Description = "CompanyName column length must be less  40"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateContactName(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mContactName, 30) Then
            e.Description = "ContactName column length must be less  30"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateContactTitle(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mContactTitle, 30) Then
            e.Description = "ContactTitle column length must be less  30"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateAddress(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mAddress, 60) Then
            e.Description = "Address column length must be less  60"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateCity(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mCity, 15) Then
            e.Description = "City column length must be less  15"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateRegion(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mRegion, 15) Then
            e.Description = "Region column length must be less  15"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidatePostalCode(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mPostalCode, 10) Then
            e.Description = "PostalCode column length must be less  10"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateCountry(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mCountry, 15) Then
            e.Description = "Country column length must be less  15"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidatePhone(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mPhone, 24) Then
            e.Description = "Phone column length must be less  24"
            Return False
        Else
            Return True
        End If
    End Function
    Private Shared Function ValidateFax(Of T As BLCustomers)(ByVal target As T, _
                ByVal e As Csla.Validation.RuleArgs) As Boolean
        If Not ValidationManager.IsMaxLength(target.mFax, 24) Then
            e.Description = "Fax column length must be less  24"
            Return False
        Else
            Return True
        End If
    End Function

#End Region

    Protected Overrides Sub AddAuthorizationRules()

    End Sub

    ''' <summary>
    ''' Adding, editing and deleting all require the same role, "DATENT".
    ''' </summary>
    Public Shared Function CanAddObject() As Boolean
        Return ApplicationContext.User.IsInRole("DATENT")
    End Function

    Public Shared Function CanEditObject() As Boolean
        Return ApplicationContext.User.IsInRole("DATENT")
    End Function

    Public Shared Function CanDeleteObject() As Boolean
        Return ApplicationContext.User.IsInRole("DATENT")
    End Function

    ''' <summary>
    ''' Reading is allowed to either role. A user holding only "BROWSE" can call GetRecord but fails
    ''' CanAddObject, CanEditObject and CanDeleteObject.
    ''' </summary>
    Public Shared Function CanGetObject() As Boolean
        If ApplicationContext.User.IsInRole("DATENT") Then
            Return True
        ElseIf ApplicationContext.User.IsInRole("BROWSE") Then
            Return True
        Else
            Return False
        End If
    End Function

#Region " Factory Methods "

    ''' <summary>
    ''' Checks the role before the data portal runs, so an unauthorized caller gets a
    ''' SecurityException and no object. The portal then calls DataPortal_Create.
    ''' </summary>
    Public Shared Function NewRecord() As BLCustomers

        If Not CanAddObject() Then
            Throw New System.Security.SecurityException("User not authorized to add data")
        End If

        Return DataPortal.Create(Of BLCustomers)()

    End Function

    ''' <summary>
    ''' The ID is wrapped in Criteria because the data portal picks the DataPortal_Fetch overload by
    ''' the criteria's type.
    ''' </summary>
    Public Shared Function GetRecord(ByVal CustomerID As String) As BLCustomers

        If Not CanGetObject() Then
            Throw New System.Security.SecurityException("User not authorized to view a data")
        End If
        Return DataPortal.Fetch(Of BLCustomers)(New Criteria(CustomerID))

    End Function

    ''' <summary>
    ''' Deletes directly by ID without fetching the customer first. The portal calls
    ''' DataPortal_Delete with this Criteria.
    ''' </summary>
    Public Shared Sub DeleteRecord(ByVal CustomerID As String)

        If Not CanDeleteObject() Then
            Throw New System.Security.SecurityException("User not authorized to delete data")
        End If
        DataPortal.Delete(New Criteria(CustomerID))

    End Sub

    ''' <summary>
    ''' The checks run in order: delete permission for a deleted object, add permission for a new
    ''' object, then edit permission for every save. A new object saved by a "DATENT" user passes
    ''' all three. MyBase.Save then routes through the data portal to DataPortal_Insert or
    ''' DataPortal_Update according to IsNew.
    ''' </summary>
    Public Overrides Function Save() As BLCustomers

        If Me.IsDeleted AndAlso Not CanDeleteObject() Then _
                 Throw New System.Security.SecurityException("User not authorized to delete data")
        If Me.IsNew AndAlso Not CanAddObject() Then _
            Throw New System.Security.SecurityException("User not authorized to add data")
        If Not CanEditObject() Then _
            Throw New System.Security.SecurityException("User not authorized to update data")
        Return MyBase.Save()

    End Function

    ''' <summary>
    ''' Being private forces creation through the factory methods and the data portal, so the role
    ''' checks cannot be bypassed with New.
    ''' </summary>
    Private Sub New()
        ' Prevent direct creation
    End Sub

    ''' <summary>
    ''' Replaces the collection with a fresh empty one. CheckRules then evaluates every rule up
    ''' front, so broken rules on the blank object are known before any property is set.
    ''' </summary>
    Private Sub DataPortal_Create()
        mOrdersCollection = CustomersOrdersCollection.NewCollection()
        ValidationRules.CheckRules()
    End Sub

    ''' <summary>
    ''' SafeDataReader returns empty strings in place of database nulls, so nullable columns such as
    ''' Region or Fax load as empty strings rather than Nothing. Disposing it through Using closes
    ''' the reader even when the not-found exception is thrown.
    ''' </summary>
    Private Sub DataPortal_Fetch(ByVal criteria As Criteria)
        Using dr As SafeDataReader = New SafeDataReader( _
            DLCustomers.GetSelectOneReader(criteria.CustomerID))
            ' No matching row means the ID does not exist, so the fetch fails with an exception
            ' instead of returning a blank customer.
            If Not dr.Read() Then
                Throw New ArgumentException("Customer not found")
            End If
            With dr
                mCustomerID = .GetString("CustomerID")
                mCompanyName = .GetString("CompanyName")
                mContactName = .GetString("ContactName")
                mContactTitle = .GetString("ContactTitle")
                mAddress = .GetString("Address")
                mCity = .GetString("City")
                mRegion = .GetString("Region")
                mPostalCode = .GetString("PostalCode")
                mCountry = .GetString("Country")
                mPhone = .GetString("Phone")
                mFax = .GetString("Fax")
                ' Runs after mCustomerID is set, so the CustomerID property returns the ID just
                ' read and the orders loaded belong to this customer.
                mOrdersCollection = CustomersOrdersCollection.GetChildren(CustomerID)
            End With
        End Using

    End Sub

    ''' <summary>
    ''' The customer row is written before the orders so that the orders are saved for a customer
    ''' that already exists in the database.
    ''' </summary>
    Protected Overrides Sub DataPortal_Insert()
        DLCustomers.InsertRecord(mCustomerID, mCompanyName, mContactName, mContactTitle, mAddress, mCity, mRegion, mPostalCode, mCountry, mPhone, mFax)
        OrdersCollection.Update()
    End Sub

    Protected Overrides Sub DataPortal_Update()
        ' The customer ID is passed last here, unlike in InsertRecord, where it comes first. The
        ' argument order must match what DLCustomers.UpdateRecord expects.
        DLCustomers.UpdateRecord(mCompanyName, mContactName, mContactTitle, mAddress, mCity, mRegion, mPostalCode, mCountry, mPhone, mFax, mCustomerID)
        OrdersCollection.Update()
    End Sub

    Private Sub DataPortal_Delete(ByVal criteria As Criteria)
        ' This instance was made by the data portal for the delete, so the customer's orders are
        ' loaded first.
        mOrdersCollection = CustomersOrdersCollection.GetChildren(criteria.CustomerID)
        ' The orders are removed before the customer row, so that no order rows are left behind
        ' for a customer that has been deleted.
        OrdersCollection.Delete()
        DLCustomers.DeleteRecord(criteria.CustomerID)
    End Sub

#End Region

#Region " Criteria "

    ''' <summary>
    ''' Serializable so the criteria can travel through the data portal. Being private, it can only
    ''' be built by this class's factory methods.
    ''' </summary>
    <Serializable()> _
    Private Class Criteria

        Private mCustomerID As String

        Public ReadOnly Property CustomerID() As String
            Get
                Return mCustomerID
            End Get
        End Property

        Public Sub New(ByVal CustomerID As String)
            mCustomerID = CustomerID
        End Sub

    End Class

#End Region

End Class
