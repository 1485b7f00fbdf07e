' Stand-in for ListViewItem.Clone under Mono (compiled only when not built on Windows): Mono 6.8's
' Clone leaves the copy's sub-items owned by the original item, so a list refilled with copies shows
' only its N°. The files' unqualified ListViewItem resolves to this class, as their Process does.
Public Class ListViewItem
    Inherits System.Windows.Forms.ListViewItem

    Public Sub New(text As String)
        MyBase.New(text)
    End Sub

    ''' <summary>A new item holding the same texts, ForeColor and Tag.</summary>
    Public Overrides Function Clone() As Object
        Dim copie As New ListViewItem(Text)
        For i As Integer = 1 To SubItems.Count - 1
            copie.SubItems.Add(SubItems(i).Text)
        Next
        copie.ForeColor = ForeColor
        copie.Tag = Tag
        Return copie
    End Function
End Class
