' Stand-in for Visual Studio's command bars (Microsoft.VisualStudio.CommandBars): the menu bar,
' the toolbars and context menus of the host, each a named list of controls. Only the members
' that the add-in and its host call.
Namespace Microsoft.VisualStudio.CommandBars

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly Bars As New List(Of CommandBar)

        Friend Function Add(ByVal Name As String) As CommandBar
            Dim Bar As New CommandBar(Name)
            Bars.Add(Bar)
            Return Bar
        End Function

        ''' <summary>A bar by its name; an unknown name throws, as the host does.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                For Each Bar As CommandBar In Bars
                    ' Only names are matched here; Visual Studio's CommandBars also takes a
                    ' 1-based number, which this stub treats as a bar name and so rejects.
                    If String.Compare(Bar.Name, CStr(Index), True) = 0 Then Return Bar
                Next
                Throw New ArgumentException("No command bar named " & CStr(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly _Name As String
        Private ReadOnly _Controls As New CommandBarControls

        Friend Sub New(ByVal Name As String)
            _Name = Name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property NameLocal() As String
            Get
                ' NameLocal is the same as Name in this stub, while Visual Studio gives the bar's
                ' name in the user interface language.
                Return _Name
            End Get
        End Property

        Public ReadOnly Property Controls() As CommandBarControls
            Get
                Return _Controls
            End Get
        End Property
    End Class

    Public Class CommandBarControls
        Implements IEnumerable
        Friend ReadOnly List As New List(Of CommandBarControl)

        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>A control by its 1-based position or by its caption.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then
                    For Each Control As CommandBarControl In List
                        If String.Compare(Control.Caption, CStr(Index), True) = 0 Then Return Control
                    Next
                    Throw New ArgumentException("No control named " & CStr(Index))
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Puts a control at a 1-based position; past the end it is appended.</summary>
        Friend Sub Insert(ByVal Control As CommandBarControl, ByVal Position As Integer)
            List.Insert(Math.Max(0, Math.Min(Position - 1, List.Count)), Control)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Friend ReadOnly CommandName As String
        Private ReadOnly _Caption As String
        Private ReadOnly _Type As MsoControlType

        Friend Sub New(ByVal Caption As String, ByVal Type As MsoControlType, Optional ByVal CommandName As String = Nothing)
            _Caption = Caption
            _Type = Type
            Me.CommandName = CommandName
        End Sub

        Public ReadOnly Property Caption() As String
            Get
                Return _Caption
            End Get
        End Property

        Public ReadOnly Property Type() As MsoControlType
            Get
                Return _Type
            End Get
        End Property
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Private ReadOnly _CommandBar As CommandBar

        Friend Sub New(ByVal Caption As String)
            MyBase.New(Caption, MsoControlType.msoControlPopup)
            _CommandBar = New CommandBar(Caption)
        End Sub

        Public ReadOnly Property CommandBar() As CommandBar
            Get
                Return _CommandBar
            End Get
        End Property
    End Class

End Namespace
