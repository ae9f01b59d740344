''' <summary>
''' Tag of every code library tree node. IsCode marks a code entry; EntryID is the node's
''' tblCodeCategory row and CodeEntryID the tblCodeEntry row it shows (-1 for a category).
''' </summary>
Public Class clsNodeTag
    Public CodeEntryID As Integer
    Public CodeText As String
    Public EntryID As Integer
    Public IsCode As Boolean
End Class
