Imports System.Text

''' <summary>
''' Each test writes the due-date section of entretien.ini and opens prochain_entretien on it, with
''' tasks that are late, due today or due later.
''' </summary>
Public Class ProchainEntretienTests

    ''' <summary>
    ''' The dates use three formats, and "demain" is no date at all, so only three rows are
    ''' expected.
    ''' </summary>
    Private Shared ReadOnly Prochains As String =
        "[Prochain(s) entretien(s)]" & vbLf &
        "Atelier 1;Presse;Graissage=" & Jour(3, "d.M.yyyy") & vbLf &
        "Atelier 1;Tour;Vidange=" & Jour(-2) & vbLf &
        "Atelier 2;Fraiseuse;Nettoyage=" & Jour(0, "dd-MM-yyyy") & vbLf &
        "Atelier 2;Scie;Affûtage=demain"

    <Fact>
    Public Sub ListeChaqueEntretienParDateAvecSonEtat()
        NouveauDossier(Prochains, Nothing)
        Using fenetre = Ouvrir(Of prochain_entretien)()
            ' Rows are sorted by date. The state cell reads "N jours de retard" when late,
            ' "Aujourd'hui" for today and "N jour(s) restant(s)" for later tasks.
            Assert.Equal({"1|Atelier 1|Tour|Vidange|" & Jour(-2) & "|2 jours de retard",
                          "2|Atelier 2|Fraiseuse|Nettoyage|" & Jour(0, "dd-MM-yyyy") & "|Aujourd'hui",
                          "3|Atelier 1|Presse|Graissage|" & Jour(3, "d.M.yyyy") & "|3 jour(s) restant(s)"}, Lignes(fenetre.ListView1))
            ' Only the late row is red; a task due today stays black like the future ones.
            Assert.Equal({Color.Red, Color.Black, Color.Black}, fenetre.ListView1.Items.Cast(Of ListViewItem)().Select(Function(it) it.ForeColor))
        End Using
    End Sub

    <Fact>
    Public Sub FiltresOtentLesTachesInactivesEtGardentLaPlageEtLeTexte()
        ' Tour and Scie have a period of 0, so they are inactive even with spaces in the key.
        ' Fraiseuse, with a period of 60, and Perceuse, with no period, stay listed.
        NouveauDossier("[Periodicité d'entretien]" & vbLf &
                       "Atelier 1; Tour; Vidange=0" & vbLf &
                       "Atelier 2; Fraiseuse; Nettoyage=60" & vbLf &
                       "Atelier 2;Scie;Affûtage=0" & vbLf &
                       "[Prochain(s) entretien(s)]" & vbLf &
                       "Atelier 1;Presse;Graissage=" & Jour(-1) & vbLf &
                       "Atelier 1;Tour;Vidange=" & Jour(2) & vbLf &
                       "Atelier 2;Scie;Affûtage=" & Jour(3) & vbLf &
                       "Atelier 2;Fraiseuse;Nettoyage=" & Jour(4) & vbLf &
                       "Atelier 2;Perceuse;Contrôle=" & Jour(5), Nothing)
        Using fenetre = Ouvrir(Of prochain_entretien)()
            Dim actives = {"1|Atelier 1|Presse", "2|Atelier 2|Fraiseuse", "3|Atelier 2|Perceuse"}
            Assert.Equal(actives, Lignes(fenetre.ListView1, 3))

            fenetre.RadioButton2.Checked = True
            ' The range -1 to 4 keeps Presse at -1 and Fraiseuse at 4, both bounds included, and
            ' drops Perceuse at 5.
            fenetre.DateTimePicker1.Value = Date.Today.AddDays(-1)
            fenetre.DateTimePicker2.Value = Date.Today.AddDays(4)
            Assert.Equal(actives.Take(2), Lignes(fenetre.ListView1, 3))
            fenetre.TextBoxFiltre.Text = "atelier"
            Assert.Equal(actives.Take(2), Lignes(fenetre.ListView1, 3))

            fenetre.RadioButton1.Checked = True
            Assert.Equal(actives, Lignes(fenetre.ListView1, 3))
            ' The text filter also searches the state column: "restant" keeps only the tasks due
            ' later and drops the late Presse.
            fenetre.TextBoxFiltre.Text = "restant"
            Assert.Equal({"1|Atelier 2|Fraiseuse", "2|Atelier 2|Perceuse"}, Lignes(fenetre.ListView1, 3))
        End Using
    End Sub

    <Fact>
    Public Sub PdfAvecEtatEtPiedDePage()
        NouveauDossier(Prochains, Nothing)
        Using fenetre = Ouvrir(Of prochain_entretien)()
            fenetre.Button2.PerformClick()
        End Using

        Dim page = PagesPdf("peap.pdf").Single()
        Assert.Contains("(2 jours de retard)", page)
        Assert.Contains("(Aujourd'hui)", page)
        ' The PDF words a future task as "dans 3 jours" rather than the list's "3 jour(s)
        ' restant(s)".
        Assert.Contains("(dans 3 jours)", page)
        Assert.Contains("(Page 1)", page)
    End Sub

    <Fact>
    Public Sub TexteNumeroteAvecRetardMarque()
        NouveauDossier(Prochains, Nothing)
        Using fenetre = Ouvrir(Of prochain_entretien)()
            ' The button is shown first because PerformClick clicks only a button that can be
            ' selected.
            fenetre.Button3.Visible = True
            fenetre.Button3.PerformClick()
        End Using

        ' Numbered lines are the only ones starting with a digit. Their rank is followed by ❌ for
        ' the late task and ✅ for the others, today's task included.
        Dim numerotees = File.ReadAllLines("peap.txt", Encoding.UTF8).Where(Function(l) l <> "" AndAlso Char.IsDigit(l(0))).ToList()
        Assert.Equal(3, numerotees.Count)
        Assert.StartsWith("1. ❌ 1", numerotees(0))
        Assert.Contains("Vidange", numerotees(0))
        Assert.StartsWith("2. ✅ 2", numerotees(1))
        Assert.StartsWith("3. ✅ 3", numerotees(2))
    End Sub
End Class
