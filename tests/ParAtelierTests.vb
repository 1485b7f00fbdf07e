Imports System.Text

''' <summary>
''' par_atelier takes its workshop from the default Form1's combo box, so every test first opens
''' Form1 on the test folder's file.
''' </summary>
Public Class ParAtelierTests

    ''' <summary>
    ''' Each line holds "workshop;machine;task = date;period". The data includes an unreadable line,
    ''' an impossible date for Atelier 3, and the same Presse Graissage key done on two dates.
    ''' </summary>
    Private Shared ReadOnly Effectues As String =
        "Atelier 1;Presse;Graissage = " & Jour(-10) & ";30" & vbLf &
        "Atelier 2;Fraiseuse;Nettoyage = " & Jour(-20) & ";60" & vbLf &
        "ligne illisible" & vbLf &
        "Atelier 1;Tour;Vidange = " & Jour(-30) & ";90" & vbLf &
        "Atelier 1;Presse;Graissage = " & Jour(-40) & ";30" & vbLf &
        "Atelier 3;Scie;Affûtage = 31/02/2026;10"

    ''' <summary>Form1 shown on the data with the workshop chosen, then par_atelier over it.</summary>
    Private Shared Function OuvrirSurAtelier(atelier As String) As par_atelier
        ' NouveauForm1 drops the previous default Form1, so the combo box refills from this
        ' folder. The workshop must be selected before par_atelier loads.
        NouveauForm1().ComboBox1.SelectedItem = atelier
        Return Ouvrir(Of par_atelier)()
    End Function

    <Fact>
    Public Sub ListeLesEntretiensDeLAtelierChoisiParDate()
        NouveauDossier(Nothing, Effectues)
        Using fenetre = OuvrirSurAtelier("Atelier 1")
            ' Rows are sorted oldest first, with the period before the date. Both Presse Graissage
            ' entries appear, so the same key is never merged.
            Assert.Equal({"1|Atelier 1|Presse|Graissage|30|" & Jour(-40),
                          "2|Atelier 1|Tour|Vidange|90|" & Jour(-30),
                          "3|Atelier 1|Presse|Graissage|30|" & Jour(-10)}, Lignes(fenetre.ListView4))
        End Using
    End Sub

    <Fact>
    Public Sub FiltresGardentLaPlageBornesComprisesEtLeTexte()
        NouveauDossier(Nothing, Effectues)
        Using fenetre = OuvrirSurAtelier("Atelier 1")
            ' The range -30 to -10 days keeps both of its bounds and drops the -40 row; numbering
            ' restarts at 1.
            fenetre.RadioButton2.Checked = True
            fenetre.DateTimePicker1.Value = Date.Today.AddDays(-30)
            fenetre.DateTimePicker2.Value = Date.Today.AddDays(-10)
            Assert.Equal({"1|Atelier 1|Tour", "2|Atelier 1|Presse"}, Lignes(fenetre.ListView4, 3))
            fenetre.TextBoxFiltre.Text = "atelier"
            Assert.Equal({"1|Atelier 1|Tour", "2|Atelier 1|Presse"}, Lignes(fenetre.ListView4, 3))

            fenetre.RadioButton1.Checked = True
            ' With the range off, "TOUR" matches regardless of case and keeps only the Tour row.
            fenetre.TextBoxFiltre.Text = "TOUR"
            Assert.Equal({"1|Atelier 1|Tour"}, Lignes(fenetre.ListView4, 3))
        End Using
    End Sub

    <Fact>
    Public Sub PdfPaysageOuAucuneDonnee()
        NouveauDossier(Nothing, Effectues)
        Using fenetre = OuvrirSurAtelier("Atelier 1")
            fenetre.Button2.PerformClick()
        End Using
        Dim lecteur As New iTextSharp.text.pdf.PdfReader("rapport.pdf")
        ' The report is landscape: its first page is wider than it is high.
        Assert.True(lecteur.GetPageSizeWithRotation(1).Width > lecteur.GetPageSizeWithRotation(1).Height)
        Dim page = PagesPdf("rapport.pdf").Single()
        Assert.Contains("(Vidange)", page)
        Assert.Contains("(Page 1)", page)

        ' The file is deleted so that the next check proves the empty export writes nothing.
        File.Delete("rapport.pdf")
        ' Atelier 3's only line has an impossible date, so its list is empty. Exporting then shows
        ' a message instead of writing. The answer is armed before the click because the message
        ' box blocks.
        Using fenetre = OuvrirSurAtelier("Atelier 3")
            Dim messages = RepondreAuMessage(DialogResult.OK)
            fenetre.Button2.PerformClick()
            Assert.Equal({"Aucune donnée à exporter."}, messages)
        End Using
        Assert.False(File.Exists("rapport.pdf"))
    End Sub

    <Fact>
    Public Sub SupprimeLesLignesChoisiesDuFichier()
        NouveauDossier(Nothing, Effectues)
        Dim fichier = Effectues.Split(CChar(vbLf))
        Using fenetre = OuvrirSurAtelier("Atelier 1")
            ' Item 1 is the Tour Vidange row at -30 days. Only its line leaves the file, and the
            ' unreadable line and the other workshops stay as written. Form1's Button13 then ends
            ' with the 2 rows left.
            fenetre.ListView4.Items(1).Selected = True
            RepondreAuMessage(DialogResult.Yes)
            fenetre.Button4.PerformClick()
            Assert.Equal(fichier.Where(Function(l) Not l.Contains("Vidange")), File.ReadAllLines("touslesentretiens.txt", Encoding.UTF8))
            Assert.Equal(2, fenetre.ListView4.Items.Count)
            Assert.EndsWith(" - 2 enregistrement(s)", Global.Reparations.My.MyProject.Forms.Form1.Button13.Text)

            ' With the range starting at -15 days, the first row is the Presse entry at -10. Only
            ' the line with that date is removed, while the -40 line with the same key stays.
            fenetre.RadioButton2.Checked = True
            fenetre.DateTimePicker1.Value = Date.Today.AddDays(-15)
            fenetre.ListView4.Items(0).Selected = True
            RepondreAuMessage(DialogResult.Yes)
            fenetre.Button4.PerformClick()
            Assert.Equal(fichier.Where(Function(l) Not l.Contains("Vidange") AndAlso Not l.Contains(Jour(-10))), File.ReadAllLines("touslesentretiens.txt", Encoding.UTF8))
        End Using
    End Sub

    <Fact>
    Public Sub SansFichierRienALister()
        NouveauDossier(Nothing, Nothing)
        ' The designer's check of RadioButton1 loads once, and Load once more: two messages.
        Dim messages = RepondreAuMessage(DialogResult.OK, 2)
        ' With no file, the combo box is empty, so the selection is set to Nothing.
        Using fenetre = OuvrirSurAtelier(Nothing)
            Assert.Empty(Global.Reparations.My.MyProject.Forms.Form1.ComboBox1.Items)
            Assert.Contains("Aucun enregistrement trouvé pour le moment.", messages)
            Assert.Empty(fenetre.ListView4.Items)
        End Using
    End Sub
End Class
