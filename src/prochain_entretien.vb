' Loads the upcoming maintenance entries from entretien.ini into ListView1 and exports them as a
' numbered text file or a PDF table. RafraichirListeAlertes reads the ini, sorts the entries by
' date, fills the list with a computed status and keeps copies in ListeOriginale. Every filter
' (the two radio buttons, the date pickers and the text box) rebuilds ListView1 from that snapshot
' and hides entries whose periodicity is "0" in the ini. The exports read whatever ListView1
' currently shows, so they follow the active filter. Load has to refresh before it filters,
' because the filters do nothing while the snapshot is empty.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Globalization

Public Class prochain_entretien

    ''' <summary>
    ''' Snapshot of every row built by RafraichirListeAlertes, in ascending date order. The filters
    ''' never reread dates from the ini; they work from these items and add these same objects back
    ''' into ListView1. Renumbering a shown row therefore also rewrites its N° here.
    ''' </summary>
    Private ListeOriginale As New List(Of ListViewItem)

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Try
            ' Ends every running process named "peap" before the file is rewritten. Any failure is
            ' swallowed so the export still goes ahead.
            For Each p In Diagnostics.Process.GetProcessesByName("peap")
                p.Kill()
            Next
        Catch

        End Try


        ' A relative name, so the file is written in the current working directory and overwritten
        ' on each export.
        Dim filePath As String = "peap.txt"
        Dim culture As CultureInfo = CultureInfo.GetCultureInfo("fr-FR")
        ' Day-first formats with '.', '/' or '-' as separator, with or without leading zeros. For
        ' example, "5.3.2025" matches "d.M.yyyy" and reads as 5 March.
        Dim formats As String() = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}

        ' Append is False, so earlier content is replaced. UTF8Encoding(True) writes a byte-order
        ' mark, which keeps the accented header and the pictograms readable in editors that check
        ' for one.
        Using writer As New StreamWriter(filePath, False, New UTF8Encoding(True))
            ' Première ligne avec titre et date
            writer.WriteLine("Prochain(s) entretien(s) à prévoir : " & DateTime.Now.ToString("dd MMMM yyyy HH:mm", culture))

            writer.WriteLine("_____________________________________________________")
            writer.WriteLine()
            ' currentIndex is kept apart from i because separator and blank rows are written
            ' without a number and must not use one up.
            Dim totalItems As Integer = ListView1.Items.Count
            Dim currentIndex As Integer = 1
            For i As Integer = 0 To totalItems - 1
                Dim item As ListViewItem = ListView1.Items(i)

                ' Analyse de la date pour le pictogramme
                Dim lineBuilder As New StringBuilder()
                ' Per-row state: the flag turns True as soon as any sub-item yields a date.
                ' extractedDate holds the last date parsed in that row, so a later cell that
                ' parses replaces an earlier one.
                Dim dateFoundAndProcessed As Boolean = False
                Dim extractedDate As DateTime = DateTime.MaxValue

                ' Each cell is scanned for a date and then padded, and all cells are concatenated
                ' into one line.
                For Each sub_item As ListViewItem.ListViewSubItem In item.SubItems
                    Dim originalText As String = sub_item.Text.Trim()
                    Dim extractedDateString As String = Nothing

                    ' Locate the date part (typically after the last '=' separator)
                    Dim lastEqualsIndex As Integer = originalText.LastIndexOf("="c)

                    ' Takes the text after the last '=' only when at least one character follows
                    ' it. A cell ending in '=' falls through to the regex instead.
                    If lastEqualsIndex >= 0 AndAlso lastEqualsIndex < originalText.Length - 1 Then
                        extractedDateString = originalText.Substring(lastEqualsIndex + 1).Trim()
                    Else
                        ' Fallback: Attempt to find common date patterns via Regex if separator is missing
                        Dim dateMatch As Match = Regex.Match(originalText, "\b\d{1,2}[./-]\d{1,2}[./-]\d{2,4}\b")
                        ' The pattern needs 1–2 digits, a separator, 1–2 digits, a separator and
                        ' 2–4 digits between word boundaries. So "12/03/2025" in the Date column
                        ' is picked up, while "Graissage" or a lone N° such as "3" is not.
                        If dateMatch.Success Then
                            extractedDateString = dateMatch.Value
                        End If
                    End If

                    ' Try to parse the extracted string into a date
                    Dim parsedDate As DateTime
                    If Not String.IsNullOrEmpty(extractedDateString) Then
                        ' Clean junk characters from date string
                        Dim junkIndex As Integer = extractedDateString.IndexOfAny(New Char() {";"c, ","c, ControlChars.Tab})
                        ' Cuts at the first ';', ',' or tab. For example, "12.03.2025; note"
                        ' becomes "12.03.2025".
                        If junkIndex >= 0 Then
                            extractedDateString = extractedDateString.Substring(0, junkIndex).Trim()
                        End If
                        ' Keeps only digits and the three separators, so stray letters or spaces
                        ' around the date cannot make both parses fail.
                        extractedDateString = New String(extractedDateString.Where(Function(ch) Char.IsDigit(ch) Or ch = "."c Or ch = "/"c Or ch = "-"c).ToArray())
                        ' The strict formats are tried first. The looser fr-FR TryParse is a
                        ' fallback that still reads day before month. .Date drops any time part.
                        If DateTime.TryParseExact(extractedDateString, formats, culture, DateTimeStyles.None, parsedDate) _
                       OrElse DateTime.TryParse(extractedDateString, culture, DateTimeStyles.None, parsedDate) Then
                            dateFoundAndProcessed = True
                            extractedDate = parsedDate.Date
                        End If
                    End If

                    ' Padding for alignment
                    Select Case Len(originalText)
                        ' Short cells are padded so columns roughly line up: a 10-character date
                        ' like "12.03.2025" becomes 20 wide, and an 8-character cell becomes 21.
                        ' Lengths not listed (4–7, 9, 14 and more) are left as they are.
                        Case 8 : originalText &= "             "
                        Case 10 : originalText &= "          "
                        Case 11 : originalText &= "         "
                        Case 12 : originalText &= "        "
                        Case 13 : originalText &= "       "
                        Case 1 : originalText &= "        "
                        Case 2 : originalText &= "        "
                        Case 3 : originalText &= "      "
                    End Select
                    lineBuilder.Append(originalText)
                Next
                ' TrimEnd removes the padding added to the last cell.
                Dim lineToWrite As String = lineBuilder.ToString().TrimEnd()
                ' Pour éviter le "rayé" ou ligne invalide
                If String.IsNullOrWhiteSpace(lineToWrite) OrElse Regex.IsMatch(lineToWrite.Trim(), "^[\-_]+$") Then
                    ' Blank rows and rows made only of '-' or '_' are copied verbatim, with no
                    ' number or pictogram, and do not advance currentIndex.
                    writer.WriteLine(lineToWrite)
                    Continue For
                End If


                ' Insertion du pictogramme
                If i = totalItems - 1 AndAlso String.IsNullOrWhiteSpace(lineToWrite) Then
                    writer.WriteLine(lineToWrite)
                    Continue For
                End If

                ' The comparison is strict, so a date equal to today gets the check mark. Only
                ' dates before today get the cross. Rows with no readable date are still numbered,
                ' just without a pictogram.
                If dateFoundAndProcessed Then
                    Dim prefix As String = ""
                    If extractedDate < DateTime.Today Then
                        prefix = "❌ " ' Retard : Croix rouge
                    Else
                        prefix = "✅ " ' Pas en retard
                    End If

                    ' Écrit la ligne avec le pictogramme au début
                    writer.WriteLine($"{currentIndex}. {prefix}{lineToWrite}")
                    currentIndex += 1 ' 🔥 Incrémente seulement pour les lignes valides
                Else
                    ' Écrit la ligne sans préfixe si la date n'a pas pu être traitée
                    writer.WriteLine($"{currentIndex}. {lineToWrite}")
                    currentIndex += 1 ' 🔥 Incrémente pour garder la numérotation propre
                End If

            Next
        End Using
        ' Opens the finished file with Process.Start after the Using block has closed it, so the
        ' content is fully flushed.
        Process.Start(filePath)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        ' Configuration de SaveFileDialog
        Form1.SaveFileDialog1.FileName = "resultats.txt"
        Form1.SaveFileDialog1.Filter = "Fichiers Text (*.txt)|*.txt|Fichier HTML (*.html)|*.html|Fichier HTM (*.htm)|*.htm|Fichiers CSV (*.CSV)|*.CSV"

        Dim result = Form1.SaveFileDialog1.ShowDialog()

        ' Vérifier si l'utilisateur a confirmé la sélection du fichier
        If result = DialogResult.OK Then

            ' Écriture du fichier
            Using writer As New StreamWriter(Form1.SaveFileDialog1.FileName)

                ' Écriture d’informations générales
                writer.Write("travail:   " & Form1.ComboBox1.Text)
                writer.WriteLine("      Etat : EC = en cours, TE = terminé, PC = pas commencé.")
                writer.WriteLine("-------------------")
                writer.WriteLine(Date.Now)
                writer.WriteLine("-------------------")

                ' Itération sur la ListView
                Dim elements As ListView.ListViewItemCollection = ListView1.Items

                For Each item As ListViewItem In elements
                    ' Pour chaque colonne, écrire le texte dans le fichier
                    For Each sub_item As ListViewItem.ListViewSubItem In item.SubItems
                        If Len(sub_item.Text) = 8 Then sub_item.Text = sub_item.Text & "             "

                        If Len(sub_item.Text) = 10 Then sub_item.Text = sub_item.Text & "          "

                        If Len(sub_item.Text) = 11 Then sub_item.Text = sub_item.Text & "         "

                        If Len(sub_item.Text) = 12 Then sub_item.Text = sub_item.Text & "        "

                        If Len(sub_item.Text) = 13 Then sub_item.Text = sub_item.Text & "       "

                        If Len(sub_item.Text) = 1 Then sub_item.Text = sub_item.Text & "        "

                        If Len(sub_item.Text) = 2 Then sub_item.Text = sub_item.Text & "        "

                        If Len(sub_item.Text) = 3 Then sub_item.Text = sub_item.Text & "      "

                        writer.Write(sub_item.Text)

                    Next
                    ' Terminer la ligne pour le formatage
                    writer.WriteLine()
                Next
                writer.Close()
            End Using
            Me.Close()
        End If

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click

    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch: columns, rows, statuses and the ListeOriginale snapshot. Any
    ''' exception is reported in a message box rather than thrown to the caller.
    ''' </summary>
    Public Sub RafraichirListeAlertes()
        Try
            Dim listView As ListView = Me.ListView1
            ' BeginUpdate is paired with EndUpdate on both the early-exit path and the normal
            ' path, so the control repaints once.
            listView.BeginUpdate()

            ' Columns are cleared as well as items, so a second call re-adds the six headers
            ' instead of doubling them.
            listView.Items.Clear()
            listView.Columns.Clear()

            listView.View = View.Details
            listView.FullRowSelect = True
            listView.GridLines = True
            listView.HeaderStyle = ColumnHeaderStyle.Clickable
            listView.ShowGroups = False

            ' The column order fixes the sub-item indexes used everywhere else: 0 N°, 1 Atelier, 2
            ' Machine, 3 Type, 4 Date, 5 État. The filters and the PDF read these positions
            ' directly.
            listView.Columns.Add("N°", 50, HorizontalAlignment.Left)
            listView.Columns.Add("Atelier", 200)
            listView.Columns.Add("Machine", 280)
            listView.Columns.Add("Type d'entretien", 280)
            listView.Columns.Add("Date", 180)
            listView.Columns.Add("État", 156)

            Dim iniPath As String = ".\entretien.ini"
            ' With no ini file the list keeps only its headers, and the method ends before the
            ' snapshot is touched.
            If Not File.Exists(iniPath) Then
                listView.EndUpdate()
                Exit Sub
            End If

            Dim entretiens As New List(Of String)

            Using reader As New StreamReader(iniPath, Encoding.UTF8)
                ' Only one section is read. Lines are collected after its header, which is matched
                ' ignoring case, until the next line starting with "["; lines without '=' are
                ' skipped.
                Dim inSection As Boolean = False
                While Not reader.EndOfStream
                    Dim line = reader.ReadLine()?.Trim()
                    If String.IsNullOrWhiteSpace(line) Then Continue While

                    If line.Equals("[Prochain(s) entretien(s)]", StringComparison.OrdinalIgnoreCase) Then
                        inSection = True
                    ElseIf inSection Then
                        If line.StartsWith("[") Then
                            ' Nouvelle section détectée → on sort
                            Exit While
                        ElseIf line.Contains("=") Then
                            entretiens.Add(line)
                        End If
                    End If
                End While
            End Using

            ' --- Configuration pour tri ---
            Dim culture As CultureInfo = CultureInfo.GetCultureInfo("fr-FR")
            ' The same day-first formats as the text export. Here they parse only the text after
            ' the last '=' of each ini line.
            Dim formats As String() = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}

            ' === TRI DES ENTRETIENS PAR DATE CROISSANTE ===
            entretiens = entretiens.OrderBy(Function(s)
                                                ' Extraire la date après le dernier "="
                                                Dim idx = s.LastIndexOf("="c)
                                                ' Entries without '=' or with an unreadable date get
                                                ' DateTime.MaxValue and sort after every dated
                                                ' entry. OrderBy is stable, so those keep their file
                                                ' order.
                                                If idx < 0 Then Return DateTime.MaxValue ' Hors tri si pas de date
                                                Dim datePart = s.Substring(idx + 1).Trim()
                                                Dim parsedDate As DateTime
                                                If DateTime.TryParseExact(datePart, formats, culture, DateTimeStyles.None, parsedDate) Then
                                                    Return parsedDate.Date
                                                Else
                                                    Return DateTime.MaxValue
                                                End If
                                            End Function).ToList()

            Dim index As Integer = 1
            For Each ligne In entretiens
                Dim idx = ligne.LastIndexOf("="c)
                If idx < 0 Then Continue For

                ' Splitting at the last '=' turns "Atelier A;Presse 2;Graissage=12.03.2025" into
                ' key "Atelier A;Presse 2;Graissage" and date "12.03.2025". Any '=' inside the
                ' names stays in the key.
                Dim clePart = ligne.Substring(0, idx).Trim()
                Dim datePart = ligne.Substring(idx + 1).Trim()

                Dim parts = clePart.Split(";"c)
                ' Keys with fewer than three ';' fields are skipped. Fields beyond the third are
                ' ignored.
                If parts.Length < 3 Then Continue For

                Dim atelier = parts(0).Trim()
                Dim machine = parts(1).Trim()
                Dim entretien = parts(2).Trim()
                Dim etat = "-"

                Dim parsedDate As DateTime
                ' Only rows whose date parses with the exact formats are added. index grows only
                ' here, so N° counts shown rows without gaps.
                If DateTime.TryParseExact(datePart, formats, culture, DateTimeStyles.None, parsedDate) Then
                    ' Positive means late. With today at 10 March, a date of 7 March gives 3 ("3
                    ' jours de retard", red); 12 March gives -2 ("2 jour(s) restant(s)").
                    Dim joursRetard As Integer = (DateTime.Today - parsedDate.Date).Days

                    Dim item As New ListViewItem(index.ToString())
                    item.SubItems.Add(atelier)
                    item.SubItems.Add(machine)
                    item.SubItems.Add(entretien)
                    item.SubItems.Add(datePart)

                    Select Case Math.Sign(joursRetard)
                        Case 1
                            etat = If(joursRetard = 1, "1 jour de retard", $"{joursRetard} jours de retard")
                            item.ForeColor = Color.Red
                        Case 0
                            etat = "Aujourd'hui"
                            item.ForeColor = Color.Black
                        Case -1
                            etat = $"{Math.Abs(joursRetard)} jour(s) restant(s)"
                            item.ForeColor = Color.Black
                    End Select

                    item.SubItems.Add(etat)
                    ListView1.Items.Add(item)
                    index += 1
                End If
            Next

            ListView1.EndUpdate()
            ' Sauvegarde de la copie originale triée
            ListeOriginale = New List(Of ListViewItem)()
            For Each item As ListViewItem In ListView1.Items
                Dim copie As New ListViewItem(item.Text)
                ' Starts at 1 because the constructor above already created sub-item 0 from
                ' item.Text.
                For i = 1 To item.SubItems.Count - 1
                    copie.SubItems.Add(item.SubItems(i).Text)
                Next
                copie.ForeColor = item.ForeColor
                copie.BackColor = item.BackColor
                copie.Tag = item.Tag ' si on avait des métadonnées
                ListeOriginale.Add(copie)
            Next

            Debug.WriteLine($"✅ {ListView1.Items.Count} entretiens chargés, triés et numérotés.")

        Catch ex As Exception
            MessageBox.Show("Erreur lors du rafraîchissement des alertes : " & ex.Message)
        End Try
    End Sub

    Private Sub prochain_entretien_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Width = 1232
        Me.Height = 672
        ' The designer already checks RadioButton1, so this raises no CheckedChanged. The list is
        ' filled by the call below, then RadioButton1's filter is applied to it.
        RadioButton1.Checked = True
        ' Must run before FiltrerAlertesParDate, which exits at once while ListeOriginale is
        ' empty.
        RafraichirListeAlertes()
        FiltrerAlertesParDate()
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            ' Fermer peap.pdf s'il est déjà ouvert
            Try
                ' Same step as in the text export: any process named "peap" is ended first, and
                ' failures are ignored.
                For Each existingProcess As Process In Process.GetProcessesByName("peap")
                    existingProcess.Kill()
                Next
            Catch
                ' Ignorer l'erreur si le fichier n'est pas ouvert
            End Try

            Dim filePath As String = "peap.pdf"
            Dim culture As CultureInfo = CultureInfo.GetCultureInfo("fr-FR")

            ' iTextSharp margins are given in points, in the order left, right, top, bottom, so
            ' the top margin is slightly larger.
            Dim document As New Document(PageSize.A4, 40, 40, 50, 40)

            ' FileMode.Create truncates an existing peap.pdf. FileShare.None keeps other processes
            ' out while it is written.
            Using fs As New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.None)
                Dim writer As PdfWriter = PdfWriter.GetInstance(document, fs)

                ' Ajout du pied de page via la classe PdfFooter
                Dim footerEvent As New PdfFooter()
                ' The page event is attached before document.Open(), so the footer handler is
                ' registered before the first page is produced.
                writer.PageEvent = footerEvent

                document.Open()

                ' Polices
                Dim fontTitre As Font = FontFactory.GetFont("Helvetica-Bold", 14)
                Dim fontNormal As Font = FontFactory.GetFont("Helvetica", 10)
                Dim fontCell As Font = FontFactory.GetFont("Helvetica", 9)
                Dim fontRetard As Font = FontFactory.GetFont("Helvetica-Bold", 9, BaseColor.RED)
                Dim fontFutur As Font = FontFactory.GetFont("Helvetica-Bold", 9, New BaseColor(0, 128, 0)) ' Vert foncé

                ' Titre
                ' The rows always come from ListView1, so the report reflects whichever filter is
                ' currently shown.
                If RadioButton1.Checked = True Then
                    document.Add(New Paragraph("Prochain(s) entretien(s) à prévoir :", fontTitre))
                    document.Add(New Paragraph(DateTime.Now.ToString("dd MMMM yyyy HH:mm", culture), fontNormal))
                    document.Add(New Paragraph(" ")) ' espace
                Else
                    document.Add(New Paragraph("Prochain(s) entretien(s) à prévoir :", fontTitre))
                    document.Add(New Paragraph($"📄 Rapport du {DateTimePicker1.Value.ToString("dd MMMM yyyy", culture)} au {DateTimePicker2.Value.ToString("dd MMMM yyyy", culture)}", fontNormal))
                    document.Add(New Paragraph(" ")) ' espace
                End If

                ' Création du tableau
                Dim table As New PdfPTable(6)
                table.WidthPercentage = 100
                ' The relative widths add up to 100, so each value acts as a percentage of the
                ' full-width table.
                table.SetWidths({6, 17, 22, 22, 13, 20})

                ' Entêtes
                Dim headers = {"N°", "Atelier", "Machine", "Type d'entretien", "Date prévue", "État"}
                ' The table has six columns, so these six header cells fill the first row. Every
                ' data row below must add exactly six cells to stay aligned.
                For Each h In headers
                    Dim cell As New PdfPCell(New Phrase(h, FontFactory.GetFont("Helvetica-Bold", 10)))
                    cell.BackgroundColor = New BaseColor(180, 180, 180)
                    cell.HorizontalAlignment = Element.ALIGN_CENTER
                    cell.Padding = 5
                    table.AddCell(cell)
                Next

                ' Remplissage records
                Dim elements As ListView.ListViewItemCollection = ListView1.Items
                Dim formats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}

                Dim rowIndex As Integer = 1
                For Each item As ListViewItem In elements
                    ' Rows with fewer than five sub-items have no Date column and are left out.
                    ' The list's own État text is not used; the status is recomputed from the date
                    ' against today.
                    If item.SubItems.Count < 5 Then Continue For

                    ' N° is copied as shown, so it follows the numbering of the active filter.
                    Dim num As String = item.SubItems(0).Text.Trim()
                    Dim atelier As String = item.SubItems(1).Text.Trim()
                    Dim machine As String = item.SubItems(2).Text.Trim()
                    Dim entretien As String = item.SubItems(3).Text.Trim()
                    Dim dateEntretien As String = item.SubItems(4).Text.Trim()

                    Dim dateParsed As DateTime
                    Dim statutText As String = ""
                    Dim statutFont As Font = fontCell

                    If DateTime.TryParseExact(dateEntretien, formats, culture, DateTimeStyles.None, dateParsed) Then
                        Dim diff As Integer = (DateTime.Today - dateParsed.Date).Days

                        ' Late rows are red, and today and future rows green. The wording differs
                        ' from the list: with a date 2 days ahead, the PDF says "dans 2 jours". An
                        ' unreadable date gives "-" in the normal cell font.
                        If diff > 0 Then
                            statutText = If(diff = 1, "1 jour de retard", $"{diff} jours de retard")
                            statutFont = fontRetard
                        ElseIf diff < 0 Then
                            Dim d = Math.Abs(diff)
                            statutText = If(d = 1, "dans 1 jour", $"dans {d} jours")
                            statutFont = fontFutur
                        Else
                            statutText = "Aujourd'hui"
                            statutFont = fontFutur
                        End If
                    Else
                        statutText = "-"
                    End If

                    ' Zebra effect
                    Dim bgColor As BaseColor = If(rowIndex Mod 2 = 0, New BaseColor(240, 240, 240), BaseColor.WHITE)

                    ' rowIndex counts only rows actually written, so the first data row is white,
                    ' the second light gray, and so on, even when rows were skipped.
                    Dim cellNum As New PdfPCell(New Phrase(num, fontCell))
                    Dim cellAtelier As New PdfPCell(New Phrase(atelier, fontCell))
                    Dim cellMachine As New PdfPCell(New Phrase(machine, fontCell))
                    Dim cellEntretien As New PdfPCell(New Phrase(entretien, fontCell))
                    Dim cellDate As New PdfPCell(New Phrase(dateEntretien, fontCell))
                    Dim cellStatut As New PdfPCell(New Phrase(statutText, statutFont))

                    For Each cell In {cellNum, cellAtelier, cellMachine, cellEntretien, cellDate, cellStatut}
                        cell.BackgroundColor = bgColor
                        cell.Padding = 5
                        cell.HorizontalAlignment = Element.ALIGN_CENTER
                    Next

                    ' The cells are added in header order; iTextSharp fills the table row by row,
                    ' six cells at a time.
                    table.AddCell(cellNum)
                    table.AddCell(cellAtelier)
                    table.AddCell(cellMachine)
                    table.AddCell(cellEntretien)
                    table.AddCell(cellDate)
                    table.AddCell(cellStatut)

                    rowIndex += 1
                Next

                document.Add(table)
                document.Close()

                footerEvent.OnCloseDocument(writer, document)

            End Using

            ' The PDF is opened only after the Using block has closed the stream.
            Process.Start(filePath)

        Catch ex As Exception
            MsgBox("Erreur lors de la création du fichier PDF : " & ex.Message, vbCritical)
        End Try
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        ' Restores the whole snapshot and then reapplies the filter. FiltrerAlertesParDate clears
        ' the list again and keeps only entries that are not excluded.
        If RadioButton1.Checked Then
            ListView1.Items.Clear()
            ListView1.Items.AddRange(ListeOriginale.ToArray()) ' remettre toutes les machines
            FiltrerAlertesParDate()
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        ' Switching to range mode applies the current picker dates right away.
        If RadioButton2.Checked Then
            FiltrerAlertesParDate()
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        ' Picker changes only refilter in range mode. In "all" mode the dates are ignored.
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
    ''' Rebuilds ListView1 from ListeOriginale for the checked radio button and hides entries whose
    ''' periodicity is "0" in the ini. Errors, including a missing ini, are shown in a message box.
    ''' </summary>
    Private Sub FiltrerAlertesParDate()
        Try
            ' Nothing to filter before RafraichirListeAlertes has filled the snapshot.
            If ListeOriginale Is Nothing OrElse ListeOriginale.Count = 0 Then Exit Sub

            ListView1.BeginUpdate()
            ListView1.Items.Clear()

            ' 🔹 Lire le fichier INI pour récupérer les entretiens à exclure
            Dim excluded As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' Tracks the latest "[...]" header so that only key=value lines under "[Periodicité
            ' d'entretien]" count. The section name is compared exactly, accent and case included.
            Dim currentSection As String = ""

            For Each lineRaw In File.ReadAllLines("entretien.ini", Encoding.UTF8)
                Dim line = lineRaw.Trim()

                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    currentSection = line
                ElseIf currentSection = "[Periodicité d'entretien]" AndAlso line.Contains("=") Then
                    Dim parts = line.Split("="c)
                    ' Lines with more than one '=' split into more than two parts and are ignored.
                    If parts.Length = 2 Then
                        Dim value = parts(1).Trim()
                        If value = "0" Then
                            ' The key is rebuilt as trimmed fields joined by "; " and lowercased.
                            ' For example, "Atelier A;Presse 2;Graissage=0" gives "atelier a;
                            ' presse 2; graissage", the same form the rows produce below.
                            excluded.Add(String.Join("; ", parts(0).Split(";"c).Select(Function(p) p.Trim())).ToLowerInvariant())
                        End If
                    End If
                End If
            Next

            ' 🔹 Dates sélectionnées
            Dim dateFrom As Date = DateTimePicker1.Value.Date
            ' .Date removes the pickers' time of day, so the bounds compare at midnight like the
            ' parsed dates.
            Dim dateTo As Date = DateTimePicker2.Value.Date

            Dim formats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}
            Dim culture = CultureInfo.GetCultureInfo("fr-FR")

            ' 🔹 Sélection des éléments à afficher
            Dim elementsToAdd As IEnumerable(Of ListViewItem)

            ' "All" mode: every snapshot row except excluded ones, in snapshot order, which is
            ' ascending date.
            If RadioButton1.Checked Then
                elementsToAdd = ListeOriginale.Where(Function(item) As Boolean
                                                         Dim cle As String =
                        $"{item.SubItems(1).Text.Trim()}; {item.SubItems(2).Text.Trim()}; {item.SubItems(3).Text.Trim()}".ToLowerInvariant()
                                                         Return Not excluded.Contains(cle)
                                                     End Function)

            ElseIf RadioButton2.Checked Then
                ' Liste des éléments retenus avec leur date
                Dim filtres As New List(Of (ListViewItem, Date))

                ' Each row is checked against the exclusions, then its date against the range.
                ' Errors in one row are swallowed so the other rows still load. The kept rows are
                ' then sorted by date; List.Sort is not stable, so rows sharing a date may swap.
                For Each item As ListViewItem In ListeOriginale
                    Try
                        ' The key is joined with "; " (semicolon and space), as the ini keys are
                        ' once their parts are trimmed, so "Atelier A; Presse 2; Graissage=0" and
                        ' "Atelier A;Presse 2;Graissage=0" both match, as in FiltrerListView.
                        Dim cle As String =
                        $"{item.SubItems(1).Text.Trim()}; {item.SubItems(2).Text.Trim()}; {item.SubItems(3).Text.Trim()}".ToLowerInvariant()

                        ' Vérifier exclusion
                        If excluded.Contains(cle) Then
                            Continue For
                        End If

                        Dim dateStr As String = item.SubItems(4).Text.Trim()
                        Dim d As Date
                        If DateTime.TryParseExact(dateStr, formats, culture, DateTimeStyles.None, d) Then
                            ' Both bounds are inclusive. From 1 March to 31 March, an entry dated
                            ' 31.03.2025 is kept. If the start is after the end, no row passes.
                            If d >= dateFrom AndAlso d <= dateTo Then
                                filtres.Add((item, d))
                            End If
                        End If
                    Catch
                        ' Ignorer les lignes mal formées
                    End Try
                Next

                ' 🔹 Tri par date pour respecter l'ordre chronologique
                filtres.Sort(Function(a, b) a.Item2.CompareTo(b.Item2))

                ' 🔹 Conversion en liste de ListViewItem
                elementsToAdd = filtres.Select(Function(x) x.Item1)

            Else
                ' Cas init ou autre
                elementsToAdd = ListeOriginale.Where(Function(item) As Boolean
                                                         ' Fallback when neither radio button is checked: the
                                                         ' same exclusion rule as "all" mode.
                                                         Dim cle As String =
                        $"{item.SubItems(1).Text.Trim()}; {item.SubItems(2).Text.Trim()}; {item.SubItems(3).Text.Trim()}".ToLowerInvariant()
                                                         Return Not excluded.Contains(cle)
                                                     End Function)
            End If

            ' 🔹 Ajout + numérotation
            ListView1.Items.AddRange(elementsToAdd.ToArray())

            ' Renumbers 1..n in display order. The shown items are the snapshot objects, so their
            ' N° in ListeOriginale changes too.
            For i = 0 To ListView1.Items.Count - 1
                ListView1.Items(i).SubItems(0).Text = (i + 1).ToString()
            Next

            ListView1.EndUpdate()
        Catch ex As Exception
            MsgBox("Erreur lors du filtrage par date : " & ex.Message, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Filters the snapshot by a lowercase substring in any column, including N° and État. Typing
    ''' "retard" keeps every late row. The text filter always starts from the full snapshot and, in
    ''' date-range mode, keeps the range of the date pickers.
    ''' </summary>
    Private Sub FiltrerListView(texte As String)
        ' Same guard as the date filter: without a snapshot there is nothing to show.
        If ListeOriginale Is Nothing OrElse ListeOriginale.Count = 0 Then Exit Sub

        ListView1.BeginUpdate()
        ListView1.Items.Clear()

        ' Exclusions are kept as three lowercased, trimmed fields and compared field by field.
        ' Spacing around ';' in the ini therefore does not matter.
        Dim nomsExclus As New List(Of (Atelier As String, Machine As String, Entretien As String))
        Dim currentSection As String = ""

        ' 🔹 Lecture du fichier INI pour extraire les lignes exclues
        For Each lineRaw In File.ReadAllLines("entretien.ini", Encoding.UTF8)
            Dim line = lineRaw.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                currentSection = line
            ElseIf currentSection = "[Periodicité d'entretien]" AndAlso line.Contains("=") Then
                Dim parts = line.Split("="c)
                ' The same rule as the date filter: exactly one '=' and a value of "0". Keys with
                ' fewer than three fields cannot exclude anything.
                If parts.Length = 2 Then
                    Dim value = parts(1).Trim()
                    If value = "0" Then
                        Dim cle = parts(0).Trim()
                        Dim champs = cle.Split(";"c)
                        If champs.Length >= 3 Then
                            nomsExclus.Add((champs(0).Trim().ToLowerInvariant(), champs(1).Trim().ToLowerInvariant(), champs(2).Trim().ToLowerInvariant()))
                        End If
                    End If
                End If
            End If
        Next
        ' 🔹 Fonction de vérification d'exclusion
        Dim estExclu = Function(item As ListViewItem) As Boolean
                           ' Rows without the three name columns are never treated as excluded.
                           If item.SubItems.Count < 4 Then Return False

                           Dim atelier = item.SubItems(1).Text.Trim().ToLowerInvariant()
                           Dim machine = item.SubItems(2).Text.Trim().ToLowerInvariant()
                           Dim entretien = item.SubItems(3).Text.Trim().ToLowerInvariant()

                           Return nomsExclus.Any(Function(p) p.Atelier = atelier AndAlso p.Machine = machine AndAlso p.Entretien = entretien)
                       End Function


        ' A null text counts as empty, which keeps every row that passes the exclusion and range
        ' checks.
        Dim filtre As String = If(texte, "").ToLowerInvariant().Trim()
        Dim formats = {"dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}

        Dim itemsToAdd As List(Of ListViewItem) = ListeOriginale _
        .Where(Function(item)
                   If estExclu(item) Then Return False
                   Dim d As Date
                   ' In range mode a row must also have a date that parses with the exact formats
                   ' and lies inside the inclusive picker range. Rows keep snapshot order here;
                   ' they are not sorted again.
                   If RadioButton2.Checked AndAlso Not (DateTime.TryParseExact(item.SubItems(4).Text.Trim(), formats, CultureInfo.GetCultureInfo("fr-FR"), DateTimeStyles.None, d) AndAlso d >= DateTimePicker1.Value.Date AndAlso d <= DateTimePicker2.Value.Date) Then Return False
                   If String.IsNullOrEmpty(filtre) Then Return True

                   Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)() _
                   .Any(Function(si) si.Text.ToLowerInvariant().Contains(filtre))
               End Function) _
        .ToList()

        ' Rows are added in snapshot order and renumbered below, so N° always runs 1..n for what
        ' is visible.
        ListView1.Items.AddRange(itemsToAdd.ToArray())

        ' 🔹 Numérotation propre
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).SubItems(0).Text = (i + 1).ToString()
        Next

        ListView1.EndUpdate()
    End Sub
    Private Function NormalizeKey(texte As String) As String
        Dim valeur = texte.ToLowerInvariant().Trim()
        valeur = Regex.Replace(valeur, "\s+", " ")
        valeur = Regex.Replace(valeur, "[^a-z0-9;\-\. ]", "")
        valeur = valeur.Replace("  ", " ").Trim()
        Return valeur
    End Function

    Private Sub TextBoxFiltre_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFiltre.TextChanged
        ' Every keystroke rereads the ini and rebuilds the list from the snapshot.
        FiltrerListView(TextBoxFiltre.Text)
    End Sub
End Class
