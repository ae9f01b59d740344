Imports System.Text.RegularExpressions

''' <summary>
''' Editor helpers over the DTE's active document.
''' </summary>
Public Class Utilities

    Private pApplicationObject As EnvDTE.DTE

    Public Sub New(ByVal ApplicationObject As EnvDTE.DTE)
        pApplicationObject = ApplicationObject
    End Sub

    ''' <summary>
    ''' The whole Sub, Function or Property around the caret, from its first line to its End line;
    ''' "" when the caret is in none.
    ''' </summary>
    Public Function GetWholeProc() As String
        Dim doc As EnvDTE.Document = pApplicationObject.ActiveDocument
        Dim textDoc As EnvDTE.TextDocument = CType(doc.Object("TextDocument"), EnvDTE.TextDocument)
        Dim sel As EnvDTE.TextSelection = CType(doc.Selection, EnvDTE.TextSelection)
        Dim lines As String() = textDoc.StartPoint.CreateEditPoint().GetText(textDoc.EndPoint).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        Dim caret As Integer = sel.ActivePoint.Line - 1
        Dim startPattern As New Regex("^\s*(\w+\s+)*(Sub|Function|Property)\s+\w+", RegexOptions.IgnoreCase)
        Dim endPattern As New Regex("^\s*End\s+(Sub|Function|Property)\b", RegexOptions.IgnoreCase)
        Dim first As Integer = caret
        Do While first >= 0
            If endPattern.IsMatch(lines(first)) AndAlso first <> caret Then Return ""
            If startPattern.IsMatch(lines(first)) AndAlso Not lines(first).TrimStart().StartsWith("'") Then Exit Do
            first -= 1
        Loop
        If first < 0 Then Return ""
        Dim last As Integer = Math.Max(first, caret)
        Do While last < lines.Length AndAlso Not endPattern.IsMatch(lines(last))
            last += 1
        Loop
        If last >= lines.Length Then Return ""
        Return String.Join(vbCrLf, lines, first, last - first + 1)
    End Function
End Class
