''' <summary>
''' Checks that Form1 lists each workshop of touslesentretiens.txt once, in first-seen order, and
''' skips the line without ";". Then each of its three buttons must open its own window modally.
''' QuandOuverte arms a timer before the click; inside the blocking modal loop, that timer reads the
''' window's list and closes it with its Button1. par_atelier must show only the workshop chosen in
''' the combo box, and Form1 must still be shown afterwards.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub ListeLesAteliersEtOuvreLesTroisFenetres()
        NouveauDossier("[Prochain(s) entretien(s)]" & vbLf & "Atelier 1;Tour;Vidange=" & Jour(-1),
                       "Atelier 2;Fraiseuse;Nettoyage = " & Jour(-20) & ";60" & vbLf &
                       "ligne illisible" & vbLf &
                       "Atelier 1;Tour;Vidange = " & Jour(-30) & ";90" & vbLf &
                       "Atelier 1;Presse;Graissage = " & Jour(-10) & ";30")
        Dim principal = NouveauForm1()
        Assert.Equal({"Atelier 2", "Atelier 1"}, principal.ComboBox1.Items.Cast(Of String)())

        principal.ComboBox1.SelectedItem = "Atelier 1"
        For Each ouverture In {(principal.Button13, GetType(par_atelier)), (principal.Button1, GetType(ALERTES)), (principal.Button2, GetType(prochain_entretien))}
            Dim ouverte As Form = Nothing
            Dim lignesVues As List(Of String) = Nothing
            QuandOuverte(Function(f) f.GetType() Is ouverture.Item2,
                         Sub(f)
                             ouverte = f
                             lignesVues = Lignes(f.Controls.OfType(Of ListView)().Single())
                             CType(f.Controls("Button1"), Button).PerformClick()
                         End Sub)
            ouverture.Item1.PerformClick()

            Assert.NotNull(ouverte)
            Assert.False(ouverte.Visible)
            Assert.NotEmpty(lignesVues)
            If ouverture.Item2 Is GetType(par_atelier) Then Assert.All(lignesVues, Sub(l) Assert.Contains("|Atelier 1|", l))
        Next
        Assert.True(principal.Visible)
    End Sub
End Class
