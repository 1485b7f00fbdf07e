' Lists maintenance tasks from entretien.ini that are due today or overdue, filters them by an
' inactivity list and a date range or search text, and exports the visible rows to a text or PDF
' report. RafraichirListeAlertes fills ListView2 from the "[Prochain(s) entretien(s)]" section.
' ALERTES_Load snapshots those rows into ListeOriginale. Every later filter rebuilds ListView2
' from that snapshot and renumbers it. Both exports read whatever ListView2 currently shows, so
' they reflect the active filter. The date formats and the fr-FR culture are repeated in each
' method that parses dates, so a new format must be added in every copy.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Public Class ALERTES


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Writes the rows currently shown in ListView2 to alertes.txt as fixed-width text, then opens
    ''' the file. Any running process named "alertes" is terminated first. Errors from that step are
    ''' swallowed by the inner Catch, so the export still goes ahead.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Try
            Try
                Dim procs = Diagnostics.Process.GetProcessesByName("alertes")
                For Each p In procs
                    p.Kill()
                Next
            Catch : End Try
            Dim cheminFichier As String = "alertes.txt"

            ' The file is overwritten (append = False) and written as UTF-8, so the emoji in the
            ' header line survive.
            Using writer As New StreamWriter(cheminFichier, False, Encoding.UTF8)
                writer.WriteLine("🚨 ALERTE(S) ENTRETIEN(S) À PRÉVOIR RAPIDEMENT :")
                writer.WriteLine("🕒 " & DateTime.Now.ToString("dd MMMM yyyy HH:mm:ss", CultureInfo.GetCultureInfo("fr-FR")))
                writer.WriteLine(New String("="c, 100))
                writer.WriteLine()

                Dim items = ListView2.Items
                ' When the list is empty, only the "Aucune alerte" lines are written. Exit Sub
                ' then leaves before Process.Start, so the file is written and closed by Using but
                ' not opened.
                If items.Count = 0 Then
                    writer.WriteLine("Aucune alerte à signaler.")
                    writer.WriteLine(New String("="c, 100))
                    Exit Sub
                Else
                    ' Each column is left-aligned and padded to 5, 20, 25, 30, 15 and 12
                    ' characters. A longer value is not cut: a 24-character atelier pushes every
                    ' later column of that row 4 characters to the right.
                    writer.WriteLine(String.Format("{0,-5}{1,-20}{2,-25}{3,-30}{4,-15}{5,-12}", "N°", "Atelier", "Machine", "Type Entretien", "Date", "Retard"))
                    writer.WriteLine(New String("_"c, 110))

                    For Each item As ListViewItem In items
                        ' Rows with fewer than six sub-items cannot supply all six columns, so
                        ' they are skipped rather than risking an index error.
                        If item.SubItems.Count < 6 Then
                            Continue For
                        End If

                        Dim n As String = item.SubItems(0).Text.Trim()
                        Dim atelier As String = item.SubItems(1).Text.Trim()
                        Dim machine As String = item.SubItems(2).Text.Trim()
                        Dim entretien As String = item.SubItems(3).Text.Trim()
                        Dim dateEntretien As String = item.SubItems(4).Text.Trim()
                        Dim retard As String = item.SubItems(5).Text.Trim()

                        ' Ignorer les lignes totalement vides ou mal formées
                        If String.IsNullOrWhiteSpace(atelier) AndAlso String.IsNullOrWhiteSpace(machine) Then
                            Continue For
                        End If

                        writer.WriteLine(String.Format("{0,-5}{1,-20}{2,-25}{3,-30}{4,-15}{5,-12}", n, atelier, machine, entretien, dateEntretien, retard))
                    Next
                End If

                writer.WriteLine()
                writer.WriteLine(New String("="c, 100))
            End Using

            ' The file is opened only after the Using block has flushed and closed it, so the
            ' viewer sees the complete content.
            Process.Start(cheminFichier)

        Catch ex As Exception
            MsgBox("Erreur lors de la création du fichier alertes.txt : " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ListView2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Rebuilds ListView2 from scratch: columns, then the entries of "[Prochain(s) entretien(s)]"
    ''' whose date is today or earlier, sorted by date and numbered from 1. It does not update
    ''' ListeOriginale, so any filter applied after a later call still works from the snapshot taken
    ''' in ALERTES_Load.
    ''' </summary>
    Public Sub RafraichirListeAlertes()
        Try
            ' Prépare la liste pour affichage
            With ListView2
                .BeginUpdate()
                .Items.Clear()
                .Columns.Clear()
                .View = View.Details
                .FullRowSelect = True
                .GridLines = True
                .HeaderStyle = ColumnHeaderStyle.Clickable
                .ShowGroups = False

                .Columns.Add("N°", 50, HorizontalAlignment.Left)
                .Columns.Add("Atelier", 200)
                .Columns.Add("Machine", 280)
                .Columns.Add("Type d'entretien", 280)
                .Columns.Add("Date", 180)
                .Columns.Add("Retard", 156)
            End With

            ' Charge les entretiens à venir depuis entretien.ini
            Dim cheminIni As String = ".\entretien.ini"
            ' Without the ini file the list keeps its new columns and no rows. EndUpdate must
            ' still be called here, because it is paired with the BeginUpdate above.
            If Not File.Exists(cheminIni) Then
                ListView2.EndUpdate()
                Exit Sub
            End If

            Dim ligne As String
            Dim prochains = New List(Of String)

            Using lecteur As New StreamReader(cheminIni, Encoding.UTF8)
                ' siNext turns on at the section header and stays on. Collection ends at the next
                ' line starting with "[", so only that one section is read. Lines without "=" are
                ' ignored.
                Dim siNext As Boolean = False
                Do While Not lecteur.EndOfStream
                    ' ReadLine can return Nothing, hence the ?. operator. The whitespace check on
                    ' the next line then skips such lines as well.
                    ligne = lecteur.ReadLine()?.Trim()

                    If String.IsNullOrWhiteSpace(ligne) Then Continue Do

                    If ligne.Equals("[Prochain(s) entretien(s)]", StringComparison.OrdinalIgnoreCase) Then
                        siNext = True
                    ElseIf siNext Then
                        If ligne.StartsWith("[") Then Exit Do
                        If ligne.Contains("=") Then prochains.Add(ligne)
                    End If
                Loop
            End Using

            ' Trie les entretiens par date
            Dim culture = CultureInfo.GetCultureInfo("fr-FR")
            Dim dateFormats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}

            ' Sorts on the text after the last "=", so a description may itself contain "=".
            ' Entries whose date does not parse get Date.MaxValue and fall to the end. OrderBy is
            ' stable, so equal dates keep their file order.
            prochains = prochains.
            OrderBy(Function(s)
                        Dim posEg = s.LastIndexOf("="c)
                        If posEg < 0 Then Return Date.MaxValue

                        Dim dateStr = s.Substring(posEg + 1).Trim()
                        Dim d As Date

                        If Date.TryParseExact(dateStr, dateFormats, culture, Globalization.DateTimeStyles.None, d) Then
                            Return d.Date
                        Else
                            Return Date.MaxValue
                        End If
                    End Function).ToList()

            ' Remplit la liste
            Dim compteur As Integer = 1

            ' Each entry must look like "atelier;machine;type=date". Entries with fewer than three
            ' ";" parts are dropped, and parts beyond the third are ignored.
            For Each entree In prochains
                Dim idxEgal = entree.LastIndexOf("="c)
                If idxEgal < 0 Then Continue For

                Dim descr = entree.Substring(0, idxEgal).Trim()
                Dim dateStr = entree.Substring(idxEgal + 1).Trim()

                Dim descrParts = descr.Split(";"c)
                If descrParts.Length < 3 Then Continue For

                Dim atelier = descrParts(0).Trim()
                Dim machine = descrParts(1).Trim()
                Dim typeEntretien = descrParts(2).Trim()

                Dim dateValue As Date
                Dim retardAffichage As String = "-"
                Dim echeanceAtteinte As Boolean = False

                If Date.TryParseExact(dateStr, dateFormats, culture, Globalization.DateTimeStyles.None, dateValue) Then
                    ' diffJours counts whole days from the due date to today. A date three days
                    ' ago gives 3 and shows "3 jours", today gives 0 and shows "Aujourd'hui". A
                    ' future date gives a negative value and the row is not added. The row is also
                    ' left out when the date cannot be parsed.
                    Dim diffJours = (Date.Today - dateValue.Date).Days
                    If diffJours >= 0 Then
                        echeanceAtteinte = True
                        If diffJours = 0 Then
                            retardAffichage = "Aujourd'hui"
                        ElseIf diffJours = 1 Then
                            retardAffichage = "1 jour"
                        Else
                            retardAffichage = $"{diffJours} jours"
                        End If
                    End If
                End If

                If echeanceAtteinte Then
                    ' compteur rises only for rows actually added, so numbering has no gaps for
                    ' skipped entries.
                    Dim item As New ListViewItem(compteur.ToString())
                    item.SubItems.Add(atelier)
                    item.SubItems.Add(machine)
                    item.SubItems.Add(typeEntretien)
                    item.SubItems.Add(dateStr)
                    item.SubItems.Add(retardAffichage)

                    ' Coloriser en rouge si la date est dépassée
                    If dateValue.Date < Date.Today Then
                        item.ForeColor = Color.Red
                    End If

                    ListView2.Items.Add(item)
                    compteur += 1
                End If
            Next
            ListView2.EndUpdate()
        Catch ex As Exception
            MessageBox.Show("Erreur lors du rafraîchissement des alertes : " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The order of steps matters: the list must be filled before the snapshot is taken, and the
    ''' snapshot must exist before FiltrerAlertesParDate can show anything. If RadioButton1 is
    ''' already checked, setting Checked to True raises no CheckedChanged event.
    ''' </summary>
    Private Sub ALERTES_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Width = 1232   ' largeur personnalisée
        Me.Height = 672

        ' Sélection radio par défaut = "Tous les entretiens"
        RadioButton1.Checked = True

        'Afficher automatiquement la liste des Alertes **
        RafraichirListeAlertes()

        ' Stocke la liste initiale non filtrée
        ListeOriginale = ListView2.Items.Cast(Of ListViewItem)().
                      Select(Function(x) CType(x.Clone(), ListViewItem)).ToList()
        ' The designer's check of RadioButton1 ran before the snapshot existed, so its filter is
        ' applied here.
        FiltrerAlertesParDate()

    End Sub

    ''' <summary>
    ''' Builds alertes.pdf from the rows in ListView2 as a six-column table, with a title that
    ''' depends on the selected mode. It then opens the file. As with the text export, processes
    ''' named "alertes" are terminated first and errors from that step are ignored.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            Try
                Dim procs = Diagnostics.Process.GetProcessesByName("alertes")
                For Each p In procs
                    p.Kill()
                Next
            Catch : End Try

            Dim cheminFichier As String = "alertes.pdf"
            Dim culture As CultureInfo = CultureInfo.GetCultureInfo("fr-FR")

            ' A4 page with margins of 40 left, 40 right, 50 top and 40 bottom, in points.
            Dim doc As New Document(PageSize.A4, 40, 40, 50, 40)
            Using fs As New FileStream(cheminFichier, FileMode.Create, FileAccess.Write, FileShare.None)

                Dim writer = PdfWriter.GetInstance(doc, fs)

                ' === Appel du pied de page justifié ===
                Dim footerEvent As New PdfFooter()
                ' The footer object is registered as the writer's page event before doc.Open, so
                ' it is in place for the first page.
                writer.PageEvent = footerEvent
                ' --------------------------------------

                doc.Open()

                ' Polices
                Dim fontTitre = FontFactory.GetFont("Helvetica-Bold", 14)
                Dim fontTexte = FontFactory.GetFont("Helvetica", 9)
                Dim fontRetard = FontFactory.GetFont("Helvetica-Bold", 9, BaseColor.RED)
                Dim fontImminent = FontFactory.GetFont("Helvetica-Bold", 9, New BaseColor(0, 128, 0))

                ' Titre
                If RadioButton1.Checked Then
                    ' Mode "Tous les entretiens"
                    doc.Add(New Paragraph("🚨 ALERTE(S) ENTRETIEN(S) À PRÉVOIR RAPIDEMENT :", fontTitre))
                    doc.Add(New Paragraph("🕒 " & DateTime.Now.ToString("dd MMMM yyyy HH:mm:ss", culture), fontTexte))
                    doc.Add(New Paragraph(" "))
                Else
                    ' Mode "Choisir les dates Du-Au"
                    doc.Add(New Paragraph("🚨 ALERTE(S) ENTRETIEN(S) À PRÉVOIR RAPIDEMENT :", fontTitre))
                    ' In date-range mode the subtitle shows the two picker dates with French month
                    ' names instead of the current time.
                    doc.Add(New Paragraph($"📄 Rapport du {DateTimePicker1.Value.ToString("dd MMMM yyyy", culture)} au {DateTimePicker2.Value.ToString("dd MMMM yyyy", culture)}", fontTexte))
                    doc.Add(New Paragraph(" "))
                End If

                ' Tableau des alertes
                Dim table As New PdfPTable(6)
                table.WidthPercentage = 100
                ' These are relative widths, not percentages. They sum to 103, so the first column
                ' gets 5/103 of the page width, about 4.9%.
                table.SetWidths({5, 22, 22, 22, 12, 20})

                ' En-têtes
                For Each col In {"N°", "Atelier", "Machine", "Type d'entretien", "Date prévue", "Retard / Prévision"}
                    Dim cell = New PdfPCell(New Phrase(col, FontFactory.GetFont("Helvetica-Bold", 10))) With {
                        .BackgroundColor = New BaseColor(180, 180, 180),
                        .HorizontalAlignment = Element.ALIGN_CENTER,
                        .Padding = 5
                    }
                    table.AddCell(cell)
                Next

                Dim lignes = ListView2.Items
                ' With an empty list only the message is added and the header-only table is
                ' discarded. If every row is skipped further down, a table holding just the header
                ' row is still added.
                If lignes.Count = 0 Then
                    doc.Add(New Paragraph("Aucune alerte à afficher.", fontTexte))
                Else
                    Dim compteur As Integer = 1
                    For Each item As ListViewItem In lignes
                        If item.SubItems.Count < 6 Then Continue For

                        Dim n As String = item.SubItems(0).Text.Trim()
                        Dim atelier As String = item.SubItems(1).Text.Trim()
                        Dim machine As String = item.SubItems(2).Text.Trim()
                        Dim entretien As String = item.SubItems(3).Text.Trim()
                        Dim dateEntretien As String = item.SubItems(4).Text.Trim()
                        Dim retard As String = item.SubItems(5).Text.Trim()

                        ' Ignore les lignes vides
                        If String.IsNullOrWhiteSpace(atelier) AndAlso String.IsNullOrWhiteSpace(machine) Then Continue For

                        ' date textuelle pour calcul
                        Dim dateValue As Date
                        Dim dateFormats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}
                        Dim jourRetard As Integer = 0
                        If Date.TryParseExact(dateEntretien, dateFormats, culture, Globalization.DateTimeStyles.None, dateValue) Then
                            ' Positive means overdue and negative means still ahead. A date two
                            ' days ago gives 2, tomorrow gives -1. This is computed on the parsed
                            ' date, not on the Retard text shown in the list.
                            jourRetard = (Date.Today - dateValue).Days
                        End If

                        ' Retard / prévision + couleurs homogénéisées avec SMS
                        Dim retardTexte As String = ""
                        Dim fontCelluleRetard As iTextSharp.text.Font = fontTexte

                        ' A failed TryParseExact leaves dateValue at its default value. The
                        ' comparison with Nothing then fails, so the cell stays empty in the
                        ' normal font.
                        If dateValue <> Nothing Then
                            ' Worked cases: 2 gives "2 jours de retard" in red, 0 gives
                            ' "Aujourd’hui" in green, and -1 gives "Dans 1 jour" in green.
                            If jourRetard > 0 Then
                                retardTexte = If(jourRetard = 1, "1 jour de retard", $"{jourRetard} jours de retard")
                                fontCelluleRetard = fontRetard ' rouge pour retard
                            ElseIf jourRetard = 0 Then
                                retardTexte = "Aujourd’hui"
                                fontCelluleRetard = fontImminent ' vert pour aujourd’hui
                            ElseIf jourRetard < 0 Then
                                Dim jours As Integer = Math.Abs(jourRetard)
                                retardTexte = If(jours = 1, "Dans 1 jour", $"Dans {jours} jours")
                                fontCelluleRetard = fontImminent ' vert pour à venir
                            End If
                        End If

                        ' Couleur de ligne alternée
                        Dim fillColor As BaseColor = If(compteur Mod 2 = 0, New BaseColor(240, 240, 240), BaseColor.WHITE)

                        ' Cellules avec fond homogène + sans couleur de texte (sauf retard / aujourd’hui)
                        Dim cellN As New PdfPCell(New Phrase(n, fontTexte))
                        Dim cellAt As New PdfPCell(New Phrase(atelier, fontTexte))
                        Dim cellMa As New PdfPCell(New Phrase(machine, fontTexte))
                        Dim cellTt As New PdfPCell(New Phrase(entretien, fontTexte))
                        Dim cellDt As New PdfPCell(New Phrase(dateEntretien, fontTexte))
                        Dim cellRt As New PdfPCell(New Phrase(retardTexte, fontCelluleRetard))

                        For Each cell In {cellN, cellAt, cellMa, cellTt, cellDt, cellRt}
                            cell.BackgroundColor = fillColor
                            cell.Padding = 5
                            cell.HorizontalAlignment = Element.ALIGN_CENTER
                        Next

                        table.AddCell(cellN)
                        table.AddCell(cellAt)
                        table.AddCell(cellMa)
                        table.AddCell(cellTt)
                        table.AddCell(cellDt)
                        table.AddCell(cellRt)

                        compteur += 1
                    Next
                    doc.Add(table)
                End If

                ' The document is closed before OnCloseDocument is called on the footer object,
                ' and both happen inside Using so the stream is still open at that point.
                doc.Close()
                footerEvent.OnCloseDocument(writer, doc)
            End Using

            Process.Start(cheminFichier)

        Catch ex As Exception
            MsgBox("Erreur lors de la création du fichier PDF : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Clones of the rows produced by RafraichirListeAlertes at load time. Every filter rebuilds
    ''' the list from these objects. Because the same objects are put back into ListView2,
    ''' renumbering also rewrites their first column here.
    ''' </summary>
    Private ListeOriginale As New List(Of ListViewItem)

    ''' <summary>
    ''' Restores the whole snapshot, then applies the inactivity filter. FiltrerAlertesParDate
    ''' clears the list again and rebuilds it from ListeOriginale.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

        If RadioButton1.Checked Then
            ' Rétablit la liste complète
            ListView2.Items.Clear()
            ListView2.Items.AddRange(ListeOriginale.ToArray())
            FiltrerAlertesParDate()

        End If

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            FiltrerAlertesParDate()
        End If
    End Sub

    ''' <summary>
    ''' Picker changes refilter only in range mode. In "Tous les entretiens" mode the dates are only
    ''' read by the PDF title.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        If RadioButton2.Checked Then
            FiltrerAlertesParDate()
        End If
    End Sub

    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker2.ValueChanged
        If RadioButton2.Checked Then
            FiltrerAlertesParDate()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ListView2 from ListeOriginale for the selected mode. Tasks listed with value 0 in
    ''' "[Periodicité d'entretien]" are always excluded. In range mode only dates inside the
    ''' pickers' range are kept, sorted by date. The search text in TextBoxFiltre is not applied
    ''' here.
    ''' </summary>
    Private Sub FiltrerAlertesParDate()
        Try
            ' With an empty snapshot the method returns before BeginUpdate and leaves the list as
            ' it is.
            If ListeOriginale Is Nothing OrElse ListeOriginale.Count = 0 Then Return

            ListView2.BeginUpdate()
            ListView2.Items.Clear()

            ' Charger les entretiens inactifs depuis le fichier
            Dim entretiensInactifs As New List(Of String)
            Dim sectionActuelle = ""
            ' File.ReadAllLines raises an exception if entretien.ini is missing, and the outer
            ' Catch reports it. The section name is compared exactly, including case and the
            ' accent.
            For Each ligne In IO.File.ReadAllLines("entretien.ini", Encoding.UTF8)
                Dim ligneNettoyee = ligne.Trim()
                If ligneNettoyee.StartsWith("[") AndAlso ligneNettoyee.EndsWith("]") Then
                    sectionActuelle = ligneNettoyee
                ElseIf sectionActuelle = "[Periodicité d'entretien]" AndAlso ligneNettoyee.Contains("=") Then
                    Dim morceaux = ligneNettoyee.Split("="c)
                    ' Only lines that split into exactly two parts around "=" and whose value is
                    ' "0" count as inactive. A key containing a second "=" is therefore never
                    ' taken.
                    If morceaux.Length = 2 AndAlso morceaux(1).Trim() = "0" Then
                        ' The ini key is trimmed part by part and rejoined with "; " before
                        ' cleaning. This makes "Atelier 1;Presse;Graissage" compare equal to the
                        ' row key built below.
                        Dim cleTexte = NettoyerTexte(String.Join("; ", morceaux(0).Split(";"c).Select(Function(p) p.Trim())))
                        entretiensInactifs.Add(cleTexte)
                    End If
                End If
            Next

            ' Déterminer le mode de filtrage
            Dim debut = DateTimePicker1.Value.Date
            Dim fin = DateTimePicker2.Value.Date

            ' Liste des formats de date possibles (ajuste selon ce que ton fichier ini contient)
            Dim dateFormats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}
            Dim cultureFr = CultureInfo.GetCultureInfo("fr-FR")

            Dim lignesFiltrées As IEnumerable(Of ListViewItem)

            If RadioButton1.Checked Then
                ' Tous les entretiens actifs (non inactifs)
                lignesFiltrées = ListeOriginale.Where(
            Function(it)
                ' Rows with fewer than five sub-items are dropped in every mode.
                If it.SubItems.Count < 5 Then Return False
                ' The key is joined with "; " and passed through NettoyerTexte, as the ini key is
                ' once its parts are trimmed and joined the same way, so "Atelier 1;Presse;Graissage"
                ' matches too. It matches the whole key or whole leading parts: a shorter key such
                ' as "Atelier 1; Presse" excludes every task of that machine, while "Graissage"
                ' does not exclude "Graissage complet".
                Dim cleZero = NettoyerTexte($"{it.SubItems(1).Text}; {it.SubItems(2).Text}; {it.SubItems(3).Text}")
                Return Not entretiensInactifs.Any(Function(zeroKey) cleZero = zeroKey OrElse cleZero.StartsWith(zeroKey & ";"))
            End Function)

            ElseIf RadioButton2.Checked Then
                ' Entretiens dans la plage choisie, hors inactifs
                Dim lignesFiltreesAvecDate As New List(Of (item As ListViewItem, [date] As Date))

                For Each it In ListeOriginale
                    Try
                        If it.SubItems.Count < 5 Then Continue For
                        Dim cleZero = NettoyerTexte($"{it.SubItems(1).Text}; {it.SubItems(2).Text}; {it.SubItems(3).Text}")
                        If entretiensInactifs.Any(Function(zeroKey) cleZero = zeroKey OrElse cleZero.StartsWith(zeroKey & ";")) Then Continue For

                        Dim dateStr = it.SubItems(4).Text.Trim()
                        Dim dateObj As Date
                        If Date.TryParseExact(dateStr, dateFormats, cultureFr, Globalization.DateTimeStyles.None, dateObj) Then
                            ' Both bounds are whole days and inclusive. If the start date is after
                            ' the end date, no row is kept. Rows whose date does not parse are
                            ' dropped in this mode.
                            If dateObj >= debut AndAlso dateObj <= fin Then
                                lignesFiltreesAvecDate.Add((it, dateObj))
                            End If
                        End If
                    Catch ex As Exception
                        ' Ignorer la ligne mal formatée
                    End Try
                Next

                ' Tri croissant en fonction de la date
                lignesFiltreesAvecDate.Sort(
            Function(a, b)
                Return a.date.CompareTo(b.date)
            End Function)

                ' On crée le IEnumerable final seulement avec les ListViewItem triés
                lignesFiltrées = lignesFiltreesAvecDate.Select(Function(x) x.item)

            Else
                ' Aucun filtre
                lignesFiltrées = ListeOriginale.Where(
            Function(it)
                If it.SubItems.Count < 5 Then Return False
                Dim cleZero = NettoyerTexte($"{it.SubItems(1).Text}; {it.SubItems(2).Text}; {it.SubItems(3).Text}")
                Return Not entretiensInactifs.Any(Function(zeroKey) cleZero = zeroKey OrElse cleZero.StartsWith(zeroKey & ";"))
            End Function)
            End If

            ListView2.Items.AddRange(lignesFiltrées.ToArray())

            ' Renumérotation
            For i As Integer = 0 To ListView2.Items.Count - 1
                ListView2.Items(i).SubItems(0).Text = (i + 1).ToString()
            Next



            ListView2.EndUpdate()
        Catch ex As Exception
            MsgBox("Erreur lors du filtrage par date : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Normalises keys for the inactivity comparison: lower case, trimmed, "°", "." and ","
    ''' removed, and " - " turned into "-". For example "Atelier N° 1; Presse - A" becomes "atelier
    ''' n 1; presse-a".
    ''' </summary>
    Private Function NettoyerTexte(txt As String) As String
        Dim t As String = txt.ToLowerInvariant().Trim()
        ' A single Replace pass halves each run of spaces but does not collapse it fully: three
        ' spaces become two.
        t = t.Replace("  ", " ")
        t = t.Replace("°", "")
        t = t.Replace(".", "")
        t = t.Replace(",", "")
        t = t.Replace(" - ", "-")
        Return t
    End Function

    ''' <summary>
    ''' Lower-cases the key and collapses every run of whitespace to one space. It then removes
    ''' every character outside a-z, 0-9, ";", "-", "." and space, so accented letters disappear:
    ''' "Entretien  Été" becomes "entretien t".
    ''' </summary>
    Private Function NormalizeKey(cle As String) As String
        Dim k As String = cle.ToLowerInvariant().Trim()
        k = System.Text.RegularExpressions.Regex.Replace(k, "\s+", " ")
        k = System.Text.RegularExpressions.Regex.Replace(k, "[^a-z0-9;\-\. ]", "")
        k = k.Replace("  ", " ").Trim()
        Return k
    End Function

    ''' <summary>
    ''' Applies the search text to the snapshot. The same inactive tasks are excluded, and in range
    ''' mode the pickers' range is enforced as well. The list is then rebuilt and renumbered.
    ''' </summary>
    Private Sub FiltrerListView(texte As String)
        If ListeOriginale Is Nothing OrElse ListeOriginale.Count = 0 Then Return

        ListView2.BeginUpdate()
        ListView2.Items.Clear()

        ' Récupérer la section [Periodicité d'entretien=0]
        ' Chaque clé ici sera de la forme "atelier-xx; machine-yy; nom entretien"
        Dim sectionActuelle = ""
        ' on repère les clés à exclure (=0)
        Dim entretiensZeroKeys As New List(Of (String, String, String))
        Dim filtered As List(Of ListViewItem)
        For Each ligne In IO.File.ReadAllLines("entretien.ini", Encoding.UTF8)
            Dim ligneNettoyee = ligne.Trim()
            If ligneNettoyee.StartsWith("[") AndAlso ligneNettoyee.EndsWith("]") Then
                sectionActuelle = ligneNettoyee
            ElseIf sectionActuelle = "[Periodicité d'entretien]" AndAlso ligneNettoyee.Contains("=") Then
                Dim morceaux = ligneNettoyee.Split("="c)
                If morceaux.Length = 2 Then
                    Dim valeur = morceaux(1).Trim()
                    If valeur = "0" Then
                        Dim cle = morceaux(0).Trim()
                        Dim parts = cle.Split(";"c)
                        If parts.Length >= 3 Then
                            ' Keys need at least three ";" parts. Only the first three are kept,
                            ' each trimmed and lower-cased but not passed through NettoyerTexte. A
                            ' key with "N°" or punctuation must therefore match the row text
                            ' exactly here, unlike in FiltrerAlertesParDate.
                            entretiensZeroKeys.Add((parts(0).Trim().ToLowerInvariant(), parts(1).Trim().ToLowerInvariant(), parts(2).Trim().ToLowerInvariant()))
                        End If
                    End If
                End If
            End If
        Next

        ' Repérer les entretiens dont ‘atelier|machine|type’
        '      correspondent à une clé de la section […=0] (à exclure)
        Dim estExclu = Function(it As ListViewItem)
                                ' Rows with fewer than four sub-items are never excluded by this
                                ' check.
                                If it.SubItems.Count < 4 Then Return False
                                Dim atelier = it.SubItems(1).Text.Trim().ToLowerInvariant()
                                Dim machine = it.SubItems(2).Text.Trim().ToLowerInvariant()
                                Dim entretien = it.SubItems(3).Text.Trim().ToLowerInvariant()
                                Return entretiensZeroKeys.Any(Function(p) p.Item1 = atelier AndAlso p.Item2 = machine AndAlso p.Item3 = entretien)
                            End Function

        ' Filtrer par texte (TextBoxFiltre)
        Dim txtFiltre As String = If(texte, "").ToLowerInvariant().Trim()

        ' On applique les filtres sur ListeOriginale
        Dim dateFormats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}
        filtered = ListeOriginale.Where(Function(item)
                                            ' The text filter starts from the whole snapshot and,
                                            ' in "Choisir les dates Du-Au" mode, keeps the range
                                            ' of the date pickers.
                                            If estExclu(item) Then Return False
                                            Dim d As Date
                                            ' In range mode a row is dropped when its date does
                                            ' not parse or falls outside the inclusive picker
                                            ' range.
                                            If RadioButton2.Checked AndAlso Not (Date.TryParseExact(item.SubItems(4).Text.Trim(), dateFormats, CultureInfo.GetCultureInfo("fr-FR"), DateTimeStyles.None, d) AndAlso d >= DateTimePicker1.Value.Date AndAlso d <= DateTimePicker2.Value.Date) Then Return False
                                            If String.IsNullOrEmpty(txtFiltre) Then Return True
                                            ' A case-insensitive substring search over every
                                            ' column, including N°. For example "pre" matches
                                            ' "Presse", and "1" also matches rows numbered 1, 10
                                            ' or 11.
                                            Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)() _
                                                .Any(Function(si) si.Text.ToLowerInvariant().Contains(txtFiltre))
                                        End Function).ToList()

        ' Affichage final + renumérotation
        ListView2.Items.AddRange(filtered.ToArray())
        For i As Integer = 0 To ListView2.Items.Count - 1
            ListView2.Items(i).SubItems(0).Text = (i + 1).ToString()
        Next
        ListView2.EndUpdate()

    End Sub

    ''' <summary>
    ''' Runs on every keystroke and always starts again from the snapshot, so deleting characters
    ''' brings rows back.
    ''' </summary>
    Private Sub TextBoxFiltre_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFiltre.TextChanged
        FiltrerListView(TextBoxFiltre.Text)
    End Sub

End Class
