' Represents one product row as an editable CSLA business object. Ten private fields hold the
' columns. Each property setter checks write permission, stores a changed value and calls
' PropertyHasChanged, which marks the object dirty and reruns that property's rules. Shared
' factory methods check roles and then call the DataPortal, which invokes the private DataPortal_
' routines that pass the fields to DLProducts. Save checks the roles again before the base class
' writes the object. The rules registered in AddBusinessRules set the broken-rule text that makes
' IsValid false.
Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports FenteDor

<Serializable()> _
Public Class BLProducts
  Inherits BusinessBase(Of BLProducts)

#Region " Business Methods "

  ''' <summary>
  ''' Backing fields are read and written directly by the validation rules and the data access code,
  ''' so those paths skip the property permission checks; the string fields start empty rather than
  ''' Nothing.
  ''' </summary>
  Private mProductID As Int32
  Private mProductName As String = String.Empty
  Private mSupplierID As Int32
  Private mCategoryID As Int32
  Private mQuantityPerUnit As String = String.Empty
  Private mUnitPrice As Decimal
  Private mUnitsInStock As Int16
  Private mUnitsOnOrder As Int16
  Private mReorderLevel As Int16
  Private mDiscontinued As Boolean

  Public Property ProductID() As Int32
    Get
      ' Passing True makes CSLA throw a security exception when the caller may not read this
      ' property, instead of returning False.
      Me.CanReadProperty(True)
      Return mProductID
    End Get
    Set(ByVal value As Int32)
      ' Writes follow the same permission rule. The Equals test then skips PropertyHasChanged when
      ' the value is unchanged, so assigning 5 over 5 leaves IsDirty untouched.
      Me.CanWriteProperty(True)
      If Not mProductID.Equals(value) Then
        mProductID = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property ProductName() As String
    Get
      Me.CanReadProperty(True)
      Return mProductName
    End Get
    Set(ByVal value As String)
      Me.CanWriteProperty(True)
      ' VB string comparison with <> treats Nothing and an empty string as equal, so setting
      ' Nothing over the empty default does not mark the object dirty.
      If mProductName <> value Then
        mProductName = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property SupplierID() As Int32
    Get
      Me.CanReadProperty(True)
      Return mSupplierID
    End Get
    Set(ByVal value As Int32)
      Me.CanWriteProperty(True)
      If Not mSupplierID.Equals(value) Then
        mSupplierID = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property CategoryID() As Int32
    Get
      Me.CanReadProperty(True)
      Return mCategoryID
    End Get
    Set(ByVal value As Int32)
      Me.CanWriteProperty(True)
      If Not mCategoryID.Equals(value) Then
        mCategoryID = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property QuantityPerUnit() As String
    Get
      Me.CanReadProperty(True)
      Return mQuantityPerUnit
    End Get
    Set(ByVal value As String)
      Me.CanWriteProperty(True)
      If mQuantityPerUnit <> value Then
        mQuantityPerUnit = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property UnitPrice() As Decimal
    Get
      Me.CanReadProperty(True)
      Return mUnitPrice
    End Get
    Set(ByVal value As Decimal)
      Me.CanWriteProperty(True)
      If Not mUnitPrice.Equals(value) Then
        mUnitPrice = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property UnitsInStock() As Int16
    Get
      Me.CanReadProperty(True)
      Return mUnitsInStock
    End Get
    Set(ByVal value As Int16)
      Me.CanWriteProperty(True)
      If Not mUnitsInStock.Equals(value) Then
        mUnitsInStock = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property UnitsOnOrder() As Int16
    Get
      Me.CanReadProperty(True)
      Return mUnitsOnOrder
    End Get
    Set(ByVal value As Int16)
      Me.CanWriteProperty(True)
      If Not mUnitsOnOrder.Equals(value) Then
        mUnitsOnOrder = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property ReorderLevel() As Int16
    Get
      Me.CanReadProperty(True)
      Return mReorderLevel
    End Get
    Set(ByVal value As Int16)
      Me.CanWriteProperty(True)
      If Not mReorderLevel.Equals(value) Then
        mReorderLevel = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Property Discontinued() As Boolean
    Get
      Me.CanReadProperty(True)
      Return mDiscontinued
    End Get
    Set(ByVal value As Boolean)
      Me.CanWriteProperty(True)
      If Not mDiscontinued.Equals(value) Then
        mDiscontinued = value
        Me.PropertyHasChanged()
      End If
    End Set
  End Property

  Public Overrides ReadOnly Property IsValid() As Boolean
    Get
      Return MyBase.IsValid
    End Get
  End Property

  Public Overrides ReadOnly Property IsDirty() As Boolean
    Get
      Return MyBase.IsDirty
    End Get
  End Property

  ''' <summary>
  ''' CSLA uses this value for Equals, GetHashCode and ToString, so two instances with the same
  ''' ProductID compare equal even when their other fields differ.
  ''' </summary>
  Protected Overrides Function GetIdValue() As Object
    Return mProductID
  End Function

#End Region

  ''' <summary>
  ''' Each rule is tied to a property name: PropertyHasChanged for that name reruns it, and
  ''' CheckRules runs them all. A rule that returns False records its e.Description as a broken
  ''' rule, and IsValid becomes False.
  ''' </summary>
  Protected Overrides Sub AddBusinessRules()
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateProductID(Of BLProducts), "ProductID")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateProductName(Of BLProducts), "ProductName")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateSupplierID(Of BLProducts), "SupplierID")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateCategoryID(Of BLProducts), "CategoryID")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateQuantityPerUnit(Of BLProducts), "QuantityPerUnit")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateUnitPrice(Of BLProducts), "UnitPrice")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateUnitsInStock(Of BLProducts), "UnitsInStock")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateUnitsOnOrder(Of BLProducts), "UnitsOnOrder")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateReorderLevel(Of BLProducts), "ReorderLevel")
    ValidationRules.AddRule(Of BLProducts)(AddressOf ValidateDiscontinued(Of BLProducts), "Discontinued")
  End Sub

#Region " Validation Rules "

#Region " Validate ProductID Property "
  ''' <summary>
  ''' The stored Int32 is checked through Services.ValidationManager.IsNumeric; SupplierID,
  ''' CategoryID, UnitsInStock, UnitsOnOrder and ReorderLevel use the same pattern.
  ''' </summary>
  Private Shared Function ValidateProductID(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check ProductID
    If Not Services.ValidationManager.IsNumeric(target.mProductID) Then
      e.Description = "ProductID must be numeric value"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate ProductID Property

#Region " Validate ProductName Property "
  ''' <summary>
  ''' A length limit of 40 is passed to IsMaxLength; QuantityPerUnit uses the same check with 20.
  ''' </summary>
  Private Shared Function ValidateProductName(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check ProductName
    If Not Services.ValidationManager.IsMaxLength(target.mProductName, 40) Then
      e.Description = "ProductName column length must be less  40"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate ProductName Property

#Region " Validate SupplierID Property "
  Private Shared Function ValidateSupplierID(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check SupplierID
    If Not Services.ValidationManager.IsNumeric(target.mSupplierID) Then
      e.Description = "SupplierID must be numeric value"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate SupplierID Property

#Region " Validate CategoryID Property "
  Private Shared Function ValidateCategoryID(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check CategoryID
    If Not Services.ValidationManager.IsNumeric(target.mCategoryID) Then
      e.Description = "CategoryID must be numeric value"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate CategoryID Property

#Region " Validate QuantityPerUnit Property "
  Private Shared Function ValidateQuantityPerUnit(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check QuantityPerUnit
    If Not Services.ValidationManager.IsMaxLength(target.mQuantityPerUnit, 20) Then
      e.Description = "QuantityPerUnit column length must be less  20"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate QuantityPerUnit Property

#Region " Validate UnitPrice Property "
  ''' <summary>
  ''' This rule is registered for UnitPrice but accepts every value, so no price ever becomes a
  ''' broken rule.
  ''' </summary>
  Private Shared Function ValidateUnitPrice(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    Return True
  End Function
#End Region '  Validate UnitPrice Property

#Region " Validate UnitsInStock Property "
  Private Shared Function ValidateUnitsInStock(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check UnitsInStock
    If Not Services.ValidationManager.IsNumeric(target.mUnitsInStock) Then
      e.Description = "UnitsInStock must be numeric value"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate UnitsInStock Property

#Region " Validate UnitsOnOrder Property "
  Private Shared Function ValidateUnitsOnOrder(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check UnitsOnOrder
    If Not Services.ValidationManager.IsNumeric(target.mUnitsOnOrder) Then
      e.Description = "UnitsOnOrder must be numeric value"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate UnitsOnOrder Property

#Region " Validate ReorderLevel Property "
  Private Shared Function ValidateReorderLevel(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    ' Check ReorderLevel
    If Not Services.ValidationManager.IsNumeric(target.mReorderLevel) Then
      e.Description = "ReorderLevel must be numeric value"
      Return False
    End If
    Return True
  End Function
#End Region '  Validate ReorderLevel Property

#Region " Validate Discontinued Property "
  ''' <summary>
  ''' Like the UnitPrice rule, this one accepts every value.
  ''' </summary>
  Private Shared Function ValidateDiscontinued(Of T As BLProducts) _
          (ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean

    Return True
  End Function
#End Region '  Validate Discontinued Property

#End Region ' Validation Rules

  Protected Overrides Sub AddAuthorizationRules()

  End Sub

  ''' <summary>
  ''' All three write-side checks test the same DATENT role, so a user who can add can also edit and
  ''' delete.
  ''' </summary>
  Public Shared Function CanAddObject() As Boolean

    'User must be in DATENT to create new Product.
    If ApplicationContext.User.IsInRole("DATENT") Then
      Return True
    Else
      Return False
    End If


  End Function

  Public Shared Function CanEditObject() As Boolean

    'User must be in DATENT to edit Product.
    If ApplicationContext.User.IsInRole("DATENT") Then
      Return True
    Else
      Return False
    End If

  End Function

  Public Shared Function CanDeleteObject() As Boolean

    'User must be in DATENT to delete Product.
    If ApplicationContext.User.IsInRole("DATENT") Then Return True
    Return False

  End Function

  ''' <summary>
  ''' Reading is allowed more widely than writing: DATENT or BROWSE is enough, so a BROWSE-only user
  ''' can fetch a product, but every save throws.
  ''' </summary>
  Public Shared Function CanGetObject() As Boolean

    'User must be in DATENT or BROWSE to get Product.
    If ApplicationContext.User.IsInRole("DATENT") Then Return True

    If ApplicationContext.User.IsInRole("BROWSE") Then Return True
    Return False

  End Function

#Region " Factory Methods "

  ''' <summary>
  ''' The role check runs before DataPortal.Create, which builds the object through the private
  ''' constructor and then runs DataPortal_Create.
  ''' </summary>
  Public Shared Function NewRecord() As BLProducts

    If Not CanAddObject() Then
      Throw New System.Security.SecurityException( _
        "User not authorized to add data")
    End If
    Return DataPortal.Create(Of BLProducts)()

  End Function


  Public Shared Function GetRecord(ByVal ProductID As Int32) As BLProducts

    If Not CanGetObject() Then
      Throw New System.Security.SecurityException( _
        "User not authorized to view a data")
    End If
    ' The Criteria type selects the DataPortal_Fetch overload; a missing row surfaces as the
    ' DataException thrown there.
    Return DataPortal.Fetch(Of BLProducts)(New Criteria(ProductID))

  End Function

  Public Shared Sub DeleteRecord(ByVal ProductID As Int32)

    If Not CanDeleteObject() Then
      Throw New System.Security.SecurityException( _
        "User not authorized to delete data")
    End If
    ' Deletes by key without loading the object, through DataPortal_Delete(Criteria).
    DataPortal.Delete(New Criteria(ProductID))

  End Sub

  ''' <summary>
  ''' The checks run in the order deleted, new, edit. The edit check applies to every save, so a new
  ''' or deleted object also needs CanEditObject. Since every check tests DATENT, a BROWSE-only user
  ''' fails at the first check that applies.
  ''' </summary>
  Public Overloads Overrides Function Save() As BLProducts

    If Me.IsDeleted AndAlso Not CanDeleteObject() Then
      Throw New System.Security.SecurityException( _
        "User not authorized to delete data")
    End If
    If Me.IsNew AndAlso Not CanAddObject() Then
      Throw New System.Security.SecurityException( _
        "User not authorized to add data")
    End If
    If Not CanEditObject() Then
      Throw New System.Security.SecurityException( _
        "User not authorized to update data")
    End If
    ' The base Save rejects an invalid object, then sends it through the DataPortal for insert,
    ' update or delete according to IsNew and IsDeleted.
    Return MyBase.Save()

  End Function
#End Region

#Region " Constructors "

  ''' <summary>
  ''' Serializable so the key can travel across the DataPortal; its type also decides which
  ''' DataPortal_Fetch and DataPortal_Delete overload receives it.
  ''' </summary>
  <Serializable()> _
  Private Class Criteria

    Private mProductID As Int32

    Public ReadOnly Property ProductID() As Int32
      Get
        Return Me.mProductID
      End Get
    End Property

    Public Sub New(ByVal ProductID As Int32)
      Me.mProductID = ProductID
    End Sub
  End Class

  ''' <summary>
  ''' Private so that callers must use the factory methods and their role checks; the DataPortal
  ''' still creates instances through reflection.
  ''' </summary>
  Private Sub New()
    ' require use of factory methods
  End Sub

#End Region

#Region " Data Access "

  Private Sub DataPortal_Create()
    ' Runs every rule once, so a freshly created object already reports broken rules for its
    ' default values.
    ValidationRules.CheckRules()
  End Sub

  Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)

    ' SafeDataReader returns default values instead of failing on database nulls, so a null
    ' QuantityPerUnit loads as an empty string.
    Using dr As New SafeDataReader(DLProducts.GetSelectOneReader(criteria.ProductID))
      ' Only the first row is read; zero rows raise a DataException naming the requested ID.
      If Not dr.Read() Then
        Throw New System.Data.DataException( _
          "Product not found: " & criteria.ProductID.ToString())
      End If

      With dr
        mProductID = .GetInt32("ProductID")
        mProductName = .GetString("ProductName")
        mSupplierID = .GetInt32("SupplierID")
        mCategoryID = .GetInt32("CategoryID")
        mQuantityPerUnit = .GetString("QuantityPerUnit")
        mUnitPrice = .GetDecimal("UnitPrice")
        mUnitsInStock = .GetInt16("UnitsInStock")
        mUnitsOnOrder = .GetInt16("UnitsOnOrder")
        mReorderLevel = .GetInt16("ReorderLevel")
        mDiscontinued = .GetBoolean("Discontinued")
      End With
    End Using

  End Sub

  Protected Overrides Sub DataPortal_Insert()

    ' ProductID goes first here but last in the update call, so each argument list must follow the
    ' parameter order of its own DLProducts method.
    DLProducts.InsertRecord( _
    mProductID, _
    mProductName, _
    mSupplierID, _
    mCategoryID, _
    mQuantityPerUnit, _
    mUnitPrice, _
    mUnitsInStock, _
    mUnitsOnOrder, _
    mReorderLevel, _
    mDiscontinued)

  End Sub

  Protected Overrides Sub DataPortal_Update()

    DLProducts.UpdateRecord( _
    mProductName, _
    mSupplierID, _
    mCategoryID, _
    mQuantityPerUnit, _
    mUnitPrice, _
    mUnitsInStock, _
    mUnitsOnOrder, _
    mReorderLevel, _
    mDiscontinued, _
    mProductID)
  End Sub

  ''' <summary>
  ''' Reached from DeleteRecord; only the key carried by the criteria is needed.
  ''' </summary>
  Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)

    DLProducts.DeleteRecord( _
    criteria.ProductID)

  End Sub

#End Region

End Class
