' Stand-in for CSLA .NET's NameValueListBase(Of K, V): a read-only list of key/value pairs for
' lookups and combo boxes (written from its callers in VBNorthwindWinDemo and the
' wizard's FenteDor.Wizard.vb).
<Serializable()> _
Public MustInherit Class NameValueListBase(Of K, V)
  Inherits BindingList(Of NameValueListBase(Of K, V).NameValuePair)

  Private mIsReadOnly As Boolean = True

  Protected Sub New()
    AllowNew = False
    AllowEdit = False
    AllowRemove = False
  End Sub

  ''' <summary>
  ''' The list refuses changes while read-only; a fetch clears it to load the pairs.
  ''' </summary>
  Public Property IsReadOnly() As Boolean
    Get
      Return mIsReadOnly
    End Get
    Protected Set(ByVal value As Boolean)
      mIsReadOnly = value
    End Set
  End Property

  Private Sub CheckWritable()
    If mIsReadOnly Then Throw New NotSupportedException("The list is read-only")
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As NameValuePair)
    CheckWritable()
    MyBase.InsertItem(index, item)
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As NameValuePair)
    CheckWritable()
    MyBase.SetItem(index, item)
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    CheckWritable()
    MyBase.RemoveItem(index)
  End Sub

  Protected Overrides Sub ClearItems()
    CheckWritable()
    MyBase.ClearItems()
  End Sub

  <Serializable()> _
  Public Class NameValuePair
    Private mKey As K
    Private mValue As V

    Public Sub New(ByVal key As K, ByVal value As V)
      mKey = key
      mValue = value
    End Sub

    Public ReadOnly Property Key() As K
      Get
        Return mKey
      End Get
    End Property

    Public ReadOnly Property Value() As V
      Get
        Return mValue
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return Convert.ToString(mValue)
    End Function
  End Class

  ''' <summary>
  ''' Fetch criteria: the type of the list to fetch.
  ''' </summary>
  <Serializable()> _
  Protected Class Criteria
    Private mCollectionType As Type

    Public Sub New(ByVal collectionType As Type)
      mCollectionType = collectionType
    End Sub

    Public ReadOnly Property CollectionType() As Type
      Get
        Return mCollectionType
      End Get
    End Property
  End Class

End Class
