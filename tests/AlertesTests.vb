Imports System.Text

''' <summary>
''' Each test writes its own entretien.ini into a fresh working folder through NouveauDossier, opens
''' ALERTES with Ouvrir, then reads its list as rows of cells joined by "|" or reads the files that
''' its buttons write.
''' </summary>
Public Class AlertesTests

    <Fact>
    Public Sub ListeLesEntretiensDusDuPlusAncienAuPlusRecent()
        ' The due dates use four formats, and all of them must parse. Three lines must stay out of
        ' the list: the future Perceuse, the impossible 31/02/2026, and the Scie line placed under
        ' "[Autre]" instead of the due-date section.
        NouveauDossier("[Prochain(s) entretien(s)]" & vbLf &
                       "Atelier 1;Presse;Graissage=" & Jour(0, "dd-MM-yyyy") & vbLf &
                       "Atelier 1;Tour;Vidange=" & Jour(-3, "d.M.yyyy") & vbLf &
                       "Atelier 2;Fraiseuse;Nettoyage=" & Jour(-1, "d/M/yyyy") & vbLf &
                       "Atelier 2;Perceuse;Contrôle=" & Jour(1) & vbLf &
                       "Atelier 2;Scie;Affûtage=31/02/2026" & vbLf &
                       "[Autre]" & vbLf &
                       "Atelier 3;Scie;Affûtage=" & Jour(-2), Nothing)
        Using fenetre = Ouvrir(Of ALERTES)()
            ' Rows run from the oldest due date: -3, then -1, then 0 days. The date cell keeps the
            ' text exactly as the file wrote it. The last cell uses the plural "3 jours", the
            ' singular "1 jour", and "Aujourd'hui" for today.
            Assert.Equal({"1|Atelier 1|Tour|Vidange|" & Jour(-3, "d.M.yyyy") & "|3 jours",
                          "2|Atelier 2|Fraiseuse|Nettoyage|" & Jour(-1, "d/M/yyyy") & "|1 jour",
                          "3|Atelier 1|Presse|Graissage|" & Jour(0, "dd-MM-yyyy") & "|Aujourd'hui"}, Lignes(fenetre.ListView2))
            ' Only the two overdue rows are red; the row due today keeps another colour.
            Assert.Equal({Color.Red, Color.Red}, fenetre.ListView2.Items.Cast(Of ListViewItem)().Take(2).Select(Function(it) it.ForeColor))
            Assert.NotEqual(Color.Red, fenetre.ListView2.Items(2).ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub FiltresOtentLesTachesInactivesEtGardentLaPlageEtLeTexte()
        ' A period of 0 marks a task inactive. The period keys here carry spaces after each ";",
        ' and the expected rows show that they still match the due-date keys written without
        ' spaces.
        NouveauDossier("[Periodicité d'entretien]" & vbLf &
                       "Atelier 1; Presse; Graissage=30" & vbLf &
                       "Atelier 1; Tour; Vidange=0" & vbLf &
                       "Atelier 2;Scie;Affûtage=0" & vbLf &
                       "[Prochain(s) entretien(s)]" & vbLf &
                       "Atelier 1;Presse;Graissage=" & Jour(-5) & vbLf &
                       "Atelier 1;Tour;Vidange=" & Jour(-4) & vbLf &
                       "Atelier 1;Tour;Vidange complète=" & Jour(-4) & vbLf &
                       "Atelier 2;Fraiseuse;Nettoyage=" & Jour(-3) & vbLf &
                       "Atelier 2;Scie;Affûtage=" & Jour(-2) & vbLf &
                       "Atelier 2;Perceuse;Contrôle=" & Jour(-1), Nothing)
        Using fenetre = Ouvrir(Of ALERTES)()
            ' Tour's "Vidange" is dropped but its "Vidange complète" stays. The inactive task is
            ' therefore matched on its whole workshop;machine;task key, not on the machine or on a
            ' prefix.
            Dim actives = {"1|Atelier 1|Presse", "2|Atelier 1|Tour", "3|Atelier 2|Fraiseuse", "4|Atelier 2|Perceuse"}
            Assert.Equal(actives, Lignes(fenetre.ListView2, 3))

            fenetre.RadioButton2.Checked = True
            ' The range -5 to -3 days keeps the rows at -5, -4 and -3, so both bounds are
            ' included; Perceuse at -1 falls out.
            fenetre.DateTimePicker1.Value = Date.Today.AddDays(-5)
            fenetre.DateTimePicker2.Value = Date.Today.AddDays(-3)
            Assert.Equal(actives.Take(3), Lignes(fenetre.ListView2, 3))
            ' "atelier" matches every row, so the date range still limits the list while a text
            ' filter is set.
            fenetre.TextBoxFiltre.Text = "atelier"
            Assert.Equal(actives.Take(3), Lignes(fenetre.ListView2, 3))

            ' The text "atelier" is still set, so going back to RadioButton1 must bring all four
            ' rows back.
            fenetre.RadioButton1.Checked = True
            Assert.Equal(actives, Lignes(fenetre.ListView2, 3))
            ' The text filter ignores case and leaves out Atelier 2. The N° column restarts at 1
            ' on what remains.
            fenetre.TextBoxFiltre.Text = "ATELIER 1"
            Assert.Equal({"1|Atelier 1|Presse|Graissage", "2|Atelier 1|Tour|Vidange complète"}, Lignes(fenetre.ListView2, 4))
        End Using
    End Sub

    <Fact>
    Public Sub PdfAvecPiedDePageSurChaquePage()
        ' Sixty overdue machines plus one task due today give more rows than one PDF page holds.
        NouveauDossier("[Prochain(s) entretien(s)]" & vbLf &
                       String.Join(vbLf, Enumerable.Range(1, 60).Select(Function(i) $"Atelier 1;Machine {i};Graissage={Jour(-i)}")) & vbLf &
                       "Atelier 2;Tour;Vidange=" & Jour(0), Nothing)
        Using fenetre = Ouvrir(Of ALERTES)()
            fenetre.Button2.PerformClick()
        End Using

        ' iTextSharp writes each string in the raw page content between parentheses, hence the
        ' searches for "(...)".
        Dim pages = PagesPdf("alertes.pdf")
        Assert.True(pages.Count >= 2)
        Assert.Contains("ENTRETIEN", pages(0))
        Assert.Contains("(60 jours de retard)", pages(0))
        ' Machine 1, at -1 day, is the most recent overdue task, so the oldest-first order puts it
        ' on the last page.
        Assert.Contains("(1 jour de retard)", pages.Last())
        For i = 0 To pages.Count - 1
            Assert.Contains($"(Page {i + 1})", pages(i))
            ' On every page, PdfFooter writes the print date in dd/MM/yyyy format and "Page N".
            Assert.Contains(Date.Today.ToString("dd/MM/yyyy"), pages(i))
        Next
    End Sub

    <Fact>
    Public Sub TexteEnColonnesOuAucuneAlerte()
        NouveauDossier("[Prochain(s) entretien(s)]" & vbLf & "Atelier 1;Tour;Vidange=" & Jour(-2), Nothing)
        Using fenetre = Ouvrir(Of ALERTES)()
            ' PerformClick raises Click only on a button that can be selected, which requires it
            ' to be visible.
            fenetre.Button3.Visible = True
            fenetre.Button3.PerformClick()
        End Using
        Dim texte = File.ReadAllLines("alertes.txt", Encoding.UTF8)
        ' The text report pads its columns left-aligned to widths of 5, 20, 25, 30, 15 and 12.
        Assert.Contains(String.Format("{0,-5}{1,-20}{2,-25}{3,-30}{4,-15}{5,-12}", "1", "Atelier 1", "Tour", "Vidange", Jour(-2), "2 jours"), texte)

        ' A task due in two days raises no alert, so the report holds the "Aucune alerte" line
        ' instead of rows.
        NouveauDossier("[Prochain(s) entretien(s)]" & vbLf & "Atelier 1;Tour;Vidange=" & Jour(2), Nothing)
        Using fenetre = Ouvrir(Of ALERTES)()
            fenetre.Button3.Visible = True
            fenetre.Button3.PerformClick()
        End Using
        Assert.Contains("Aucune alerte à signaler.", File.ReadAllLines("alertes.txt", Encoding.UTF8))
    End Sub
End Class
