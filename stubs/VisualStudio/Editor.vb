' Visual Studio stand-in: the active document in the editor, its selection, text document and points
' (character offsets into the editor's text).
Imports EnvDTE

Public Class DocumentHost
    Public ReadOnly Name As String
    Public ReadOnly Editor As TextBox

    Public Sub New(ByVal host As DteHost, ByVal path As String)
        Name = IO.Path.GetFileName(path)
        Editor = host.MainWindow.Editor
        Editor.Text = IO.File.ReadAllText(path).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Sub

    Public ReadOnly Property Selection() As Object
        Get
            Return Adapter.Wrap(Of TextSelection)(New TextSelectionHost(Me))
        End Get
    End Property

    Public Function [Object](ByVal modelKind As String) As Object
        ' modelKind is ignored: every kind gives a TextDocument here, while Visual Studio returns
        ' the object of the named kind.
        Return Adapter.Wrap(Of TextDocument)(New TextDocumentHost(Me))
    End Function

    ''' <summary>Puts value in place of length characters at offset.</summary>
    Public Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal value As String)
        Editor.Text = Editor.Text.Substring(0, offset) & value & Editor.Text.Substring(offset + length)
    End Sub
End Class

Public Class TextSelectionHost
    Private ReadOnly document As DocumentHost

    Public Sub New(ByVal document As DocumentHost)
        Me.document = document
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return document.Editor.SelectedText
        End Get
    End Property

    Public ReadOnly Property ActivePoint() As PointHost
        Get
            Return New PointHost(document, document.Editor.SelectionStart + document.Editor.SelectionLength)
        End Get
    End Property

    Public Sub SelectAll()
        document.Editor.SelectAll()
    End Sub

    ''' <summary>Replaces the selection; with vsInsertFlagsContainNewText the new text stays selected.</summary>
    Public Sub Insert(ByVal value As String, ByVal options As Integer)
        Dim start As Integer = document.Editor.SelectionStart
        document.Replace(start, document.Editor.SelectionLength, value)
        ' Other flags are ignored, so the text always replaces the selection, unlike Visual
        ' Studio, where vsInsertFlagsInsertAtStart and vsInsertFlagsInsertAtEnd insert beside the
        ' selection instead.
        If (options And vsInsertFlags.vsInsertFlagsContainNewText) <> 0 Then
            document.Editor.Select(start, value.Length)
        Else
            document.Editor.Select(start + value.Length, 0)
        End If
    End Sub
End Class

Public Class TextDocumentHost
    Private ReadOnly document As DocumentHost

    Public Sub New(ByVal document As DocumentHost)
        Me.document = document
    End Sub

    Public ReadOnly Property StartPoint() As PointHost
        Get
            Return New PointHost(document, 0)
        End Get
    End Property

    Public ReadOnly Property EndPoint() As PointHost
        Get
            Return New PointHost(document, document.Editor.TextLength)
        End Get
    End Property
End Class

''' <summary>TextPoint, VirtualPoint and EditPoint: a character offset in the document.</summary>
Public Class PointHost
    Private ReadOnly document As DocumentHost
    Public Offset As Integer

    Public Sub New(ByVal document As DocumentHost, ByVal offset As Integer)
        Me.document = document
        Me.Offset = offset
    End Sub

    Private Function LineStart(ByVal at As Integer) As Integer
        Return If(at = 0, 0, document.Editor.Text.LastIndexOf(vbLf, at - 1) + 1)
    End Function

    Public ReadOnly Property Line() As Integer
        Get
            Return document.Editor.Text.Substring(0, Offset).Count(Function(c) c = vbLf) + 1
        End Get
    End Property

    Public Function CreateEditPoint() As PointHost
        Return New PointHost(document, Offset)
    End Function

    ''' <summary>Moves up count lines, keeping the column where that line is long enough.</summary>
    Public Sub LineUp(ByVal count As Integer)
        Dim text As String = document.Editor.Text
        Dim start As Integer = LineStart(Offset)
        Dim column As Integer = Offset - start
        For i As Integer = 1 To count
            If start = 0 Then Exit For
            start = LineStart(start - 1)
        Next
        Dim lineEnd As Integer = text.IndexOf(vbLf, start)
        If lineEnd < 0 Then lineEnd = text.Length
        If lineEnd > start AndAlso text(lineEnd - 1) = vbCr Then lineEnd -= 1
        Offset = Math.Min(start + column, lineEnd)
    End Sub

    Public Sub Insert(ByVal value As String)
        document.Replace(Offset, 0, value)
        Offset += value.Length
    End Sub

    ''' <summary>The text up to another point, or the given number of characters on.</summary>
    Public Function GetText(ByVal pointOrCount As Object) As String
        Dim target As Object = Adapter.Unwrap(pointOrCount)
        Dim other As Integer = If(TypeOf target Is PointHost, CType(target, PointHost).Offset, Offset + CInt(target))
        Return document.Editor.Text.Substring(Math.Min(Offset, other), Math.Abs(other - Offset))
    End Function
End Class
