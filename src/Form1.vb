Imports System.IO
Imports System.Text

Public Class Form1

    ''' <summary>
    ''' Lists each workshop of touslesentretiens.txt once: the part of each key before the first
    ''' ";". With no file the list stays empty.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fichierTexte As String = ".\touslesentretiens.txt"
        If Not File.Exists(fichierTexte) Then Exit Sub

        For Each ligne As String In File.ReadAllLines(fichierTexte, Encoding.UTF8)
            Dim atelier = ligne.Split(";"c)(0).Trim()
            If ligne.Contains(";") AndAlso atelier <> "" AndAlso Not ComboBox1.Items.Contains(atelier) Then ComboBox1.Items.Add(atelier)
        Next
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    ' The three windows have no control box: each is shown modally and closed by its "Fermer".
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        par_atelier.ShowDialog()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ALERTES.ShowDialog()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        prochain_entretien.ShowDialog()
    End Sub
End Class
