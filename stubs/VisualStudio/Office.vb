' Stand-in for the Microsoft Office command-bar library (Microsoft.Office.Core) that Visual Studio
' hosts; not served by any registry. Only the members the add-in and the host call.
Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIcon = 1
        msoButtonIconAndCaption = 3
    End Enum

    Public Enum MsoBarPosition
        msoBarTop = 1
        msoBarFloating = 4
    End Enum

    Public Class CommandBars
        Implements IEnumerable
        Public ReadOnly Bars As New List(Of CommandBar)
        Public Event Changed()

        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            ' Position, MenuBar and Temporary are ignored, so every bar is drawn as a toolbar at
            ' the top, unlike Office, where msoBarFloating floats it.
            Dim bar As New CommandBar(Me, CStr(Name))
            Bars.Add(bar)
            OnChanged()
            Return bar
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                ' An unknown name gives Nothing here, while Office raises an error.
                If TypeOf Index Is String Then Return Bars.Find(Function(b) b.Name = CStr(Index))
                Return Bars(CInt(Index) - 1)
            End Get
        End Property

        Public Sub OnChanged()
            RaiseEvent Changed()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Bars.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private pName As String
        ' The popup control whose items this bar holds; its caption is the bar's name.
        Friend Popup As CommandBarControl
        Private pVisible As Boolean
        Public ReadOnly Controls As CommandBarControls
        Friend ReadOnly Owner As CommandBars

        Public Sub New(ByVal owner As CommandBars, ByVal name As String)
            Me.Owner = owner
            pName = name
            Controls = New CommandBarControls(Me)
        End Sub

        Public Property Visible() As Boolean
            Get
                Return pVisible
            End Get
            Set(ByVal value As Boolean)
                pVisible = value
                If Owner IsNot Nothing Then Owner.OnChanged()
            End Set
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return If(Popup Is Nothing, pName, Popup.Caption)
            End Get
        End Property

        Public Sub Delete()
            If Owner IsNot Nothing Then Owner.Bars.Remove(Me) : Owner.OnChanged()
        End Sub
    End Class

    Public Class CommandBarControls
        Implements IEnumerable
        Public ReadOnly Items As New List(Of CommandBarControl)
        Friend ReadOnly Bar As CommandBar

        Public Sub New(ByVal bar As CommandBar)
            Me.Bar = bar
        End Sub

        Public Function Add(Optional ByVal Type As Object = MsoControlType.msoControlButton, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim control As CommandBarControl
            ' Id, Parameter and Temporary are ignored, and every type other than a popup makes a
            ' plain button, unlike Office, where an Id adds that built-in control.
            If CInt(Type) = MsoControlType.msoControlPopup Then
                control = New CommandBarPopup(Bar.Owner)
            Else
                control = New CommandBarButton()
            End If
            control.Parent = Me
            Dim index As Integer = Items.Count
            If Before IsNot Nothing AndAlso CInt(Before) >= 1 AndAlso CInt(Before) <= Items.Count Then index = CInt(Before) - 1
            Items.Insert(index, control)
            Changed()
            Return control
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then Return Items.Find(Function(c) c.Caption.Replace("&", "") = CStr(Index).Replace("&", ""))
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Changed()
            If Bar.Owner IsNot Nothing Then Bar.Owner.OnChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Private pCaption As String = ""
        Public BeginGroup As Boolean
        Public Style As MsoButtonStyle
        Public FaceId As Integer
        Public Face As Image
        Public Parent As CommandBarControls
        ' A popup's items; Nothing on a button.
        Public Controls As CommandBarControls
        ' The host raises CommandBarEvents.Click through this.
        Public Event Click(ByVal control As CommandBarControl)

        Public Overridable ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlButton
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return pCaption
            End Get
            Set(ByVal value As String)
                pCaption = value
                If Parent IsNot Nothing Then Parent.Changed()
            End Set
        End Property

        ''' <summary>Takes the face from the image on the clipboard.</summary>
        Public Sub PasteFace()
            If Clipboard.ContainsImage() Then Face = Clipboard.GetImage()
            If Parent IsNot Nothing Then Parent.Changed()
        End Sub

        Public Sub Execute()
            RaiseEvent Click(Me)
        End Sub

        Public Sub Delete()
            If Parent IsNot Nothing Then Parent.Items.Remove(Me) : Parent.Changed()
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly CommandBar As CommandBar

        Public Sub New(ByVal owner As CommandBars)
            CommandBar = New CommandBar(owner, "")
            CommandBar.Popup = Me
            Controls = CommandBar.Controls
        End Sub

        Public Overrides ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlPopup
            End Get
        End Property
    End Class

End Namespace
