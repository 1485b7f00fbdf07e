Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Public Class par_atelier
    Dim fichierTexte As String = "touslesentretiens.txt"
    Private Sub par_atelier_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Width = 1232
        Me.Height = 672
        RadioButton1.Checked = True
        ' The designer already checks RadioButton1, so setting Checked to True raises no
        ' CheckedChanged, and the first load has to be called here.
        Call ChargerTousLesEntretiens()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub TextBoxFiltre_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFiltre.TextChanged
        FiltrerListView(TextBoxFiltre.Text)
    End Sub
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub
    ''' <summary>
    ''' Writes the displayed rows to rapport.pdf in the working directory, sorted by date, and opens
    ''' it with the associated program. Any failure is reported in a message box.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Try
            ' 🔍 Vérifier si la ListView contient des données avant d'exporter
            If ListView4.Items.Count = 0 Then
                ' The report holds only the rows now displayed, so the text filter and the date
                ' range both limit it.
                MsgBox("Aucune donnée à exporter.", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' 📄 Définir le fichier PDF
            Dim cheminPDF As String = ".\rapport.pdf"
            Dim doc As New Document(PageSize.A4.Rotate(), 50, 50, 40, 35) ' Format paysage

            ' FileMode.Create overwrites the previous report. If rapport.pdf is still held open by
            ' another program, this throws and the Catch below shows the message.
            Using fs As New FileStream(cheminPDF, FileMode.Create, FileAccess.Write, FileShare.None)
                Dim writer As PdfWriter = PdfWriter.GetInstance(doc, fs)
                writer.PageEvent = New PdfFooter() ' Ajouter un pied de page
                ' The page event is attached before Open so that it applies from the first page.
                doc.Open()

                ' 🆕 Ajouter la Date de Génération
                Dim dateGeneration As String = DateTime.Now.ToString("dd MMMM yyyy", CultureInfo.GetCultureInfo("fr-FR"))
                Dim titre As String

                ' 📝 Ajouter le Titre selon l'option sélectionnée
                If RadioButton1.Checked Then
                    titre = $"Rapport complet du {dateGeneration}"
                Else
                    ' Month names here follow the current culture, while dateGeneration is fixed
                    ' to fr-FR.
                    titre = $"Rapport du {DateTimePicker1.Value:dd MMMM yyyy} au {DateTimePicker2.Value:dd MMMM yyyy}"
                End If

                ' 📌 Ajouter le Titre
                Dim fontTitre As Font = FontFactory.GetFont("Helvetica-Bold", 14)
                Dim paragrapheTitre As New Paragraph(titre, fontTitre)
                paragrapheTitre.Alignment = Element.ALIGN_CENTER
                doc.Add(paragrapheTitre)
                doc.Add(New Paragraph(" ")) ' Espacement

                ' 📊 Créer le Tableau PDF
                Dim table As New PdfPTable(6) ' 6 colonnes
                table.WidthPercentage = 100
                table.HorizontalAlignment = Element.ALIGN_CENTER
                ' These are relative widths, one per column. The array must have exactly six
                ' entries to match PdfPTable(6).
                table.SetWidths({6, 22, 25, 25, 12, 10}) ' Ajustement des largeurs

                ' 📌 Ajouter les en-têtes
                Dim entetes() As String = {"N°", "Atelier", "Machine", "Type d'entretien", "Périodicité (en jours)", "Date"}
                For Each entete In entetes
                    Dim cell As New PdfPCell(New Phrase(entete, FontFactory.GetFont("Helvetica-Bold", 10)))
                    cell.BackgroundColor = New BaseColor(180, 180, 180) ' Fond gris
                    cell.HorizontalAlignment = Element.ALIGN_CENTER
                    cell.Padding = 6
                    table.AddCell(cell)
                Next

                ' 📌 Récupérer les données et les trier par date
                Dim lignesTriees = ListView4.Items.Cast(Of ListViewItem)().
    OrderBy(Function(it)
                Try
                    ' Rows whose Date text does not fit dd/MM/yyyy sort as DateTime.MinValue and
                    ' are printed first.
                    Return DateTime.ParseExact(it.SubItems(5).Text, "dd/MM/yyyy", CultureInfo.InvariantCulture)
                Catch
                    Return DateTime.MinValue
                End Try
            End Function).ToList()

                ' 📊 Ajouter les données au tableau
                Dim compteur As Integer = 1
                For Each Item As ListViewItem In lignesTriees
                    Dim fontData As Font = FontFactory.GetFont("Helvetica", 10)
                    Dim bgColor As BaseColor = If(compteur Mod 2 = 0, New BaseColor(245, 245, 245), BaseColor.WHITE) ' Alternance des couleurs

                    ' Assurez-vous que la ligne contient suffisamment de colonnes
                    If Item.SubItems.Count < 6 Then
                        ' Passe à la ligne suivante si le nombre de sous-éléments est insuffisant
                        Continue For
                    End If

                    ' N° comes from compteur, not from the list. Skipped rows take no number, so
                    ' the PDF numbers stay consecutive and the grey shading keeps alternating.
                    Dim valeurs() As String = {compteur.ToString(), Item.SubItems(1).Text, Item.SubItems(2).Text,
                                      Item.SubItems(3).Text, Item.SubItems(4).Text, Item.SubItems(5).Text}
                    For Each valeur In valeurs
                        Dim cell As New PdfPCell(New Phrase(valeur, fontData))
                        cell.BackgroundColor = bgColor
                        cell.Padding = 6
                        cell.HorizontalAlignment = Element.ALIGN_CENTER
                        cell.VerticalAlignment = Element.ALIGN_MIDDLE
                        table.AddCell(cell)
                    Next
                    compteur += 1
                Next

                doc.Add(table) ' Ajouter le tableau au PDF
                ' Close stays inside the Using so the PDF is completed while the stream is still
                ' open. The viewer is started only after the Using has released the file.
                doc.Close() ' Fermer le document
            End Using

            ' 📂 Ouvrir automatiquement le fichier PDF
            Process.Start(cheminPDF)

        Catch ex As Exception
            ' ⚠️ Gestion des erreurs
            MsgBox("Erreur lors de la création du rapport PDF : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            ' CheckedChanged fires when a radio loses its check as well as when it gains it. The
            ' guard keeps one reload per switch.
            FiltrerEntretiensParDate()
        End If
    End Sub
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            ChargerTousLesEntretiens()
        End If
    End Sub

    Private Sub Label12_Click(sender As Object, e As EventArgs) Handles Label12.Click

    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click

    End Sub

    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker2.ValueChanged
        ' In "all" mode a date change only stores the range. It is used when RadioButton2 is
        ' checked later.
        If RadioButton2.Checked Then
            FiltrerEntretiensParDate()
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        If RadioButton2.Checked Then
            FiltrerEntretiensParDate()
        End If
    End Sub

    Private Sub ListView4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView4.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Removes the selected rows from the file after confirmation, then reloads through
    ''' ChargerTousLesEntretiens. An empty selection or "No" leaves the file untouched.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Vérifie si au moins une ligne est sélectionnée
        If ListView4.SelectedItems.Count = 0 Then
            MessageBox.Show("Aucun élément sélectionné.", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Demande confirmation à l'utilisateur
        Dim reponse As DialogResult = MessageBox.Show(
        "Vous êtes sur le point de supprimer les éléments sélectionnés du fichier texte." &
        vbCrLf &
        "Voulez-vous continuer ?",
        "Confirmation de suppression",
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Warning
    )

        ' Si l'utilisateur clique sur "Non", on arrête la procédure
        If reponse = DialogResult.No Then Exit Sub

        ' Lire toutes les lignes du fichier texte
        Dim lignes As List(Of String) = File.ReadAllLines(fichierTexte, Encoding.UTF8).ToList()
        Dim indicesASupprimer As New List(Of Integer)

        ' Récupère la ligne du fichier de chaque élément sélectionné, gardée dans son Tag
        For Each Item As ListViewItem In ListView4.SelectedItems
            indicesASupprimer.Add(CInt(Item.Tag))
        Next

        ' Supprime les lignes en commençant par la fin (pour éviter les décalages)
        indicesASupprimer.Sort()
        indicesASupprimer.Reverse()

        For Each index As Integer In indicesASupprimer
            ' Indexes beyond the file's line count are ignored instead of throwing.
            If index >= 0 AndAlso index < lignes.Count Then
                lignes.RemoveAt(index)
            End If
        Next

        ' Enregistre les modifications dans le fichier texte
        File.WriteAllLines(fichierTexte, lignes, Encoding.UTF8)

        ' Recharge la ListView avec les données mises à jour
        Call ChargerTousLesEntretiens()
        ' This runs after the reload, so the count on Form1's button is that of the reloaded list
        ' for the current workshop.
        Form1.Button13.Text = "Liste de tous les entretiens effectués ou ceux choisis - " & ListView4.Items.Count.ToString() & " enregistrement(s)"
    End Sub

    ''' <summary>
    ''' Reads the file and keeps the well-formed rows of the selected workshop. It lists them by
    ''' ascending date with N° from 1 and stores clones in ListeOriginale for the text filter. If
    ''' the file is missing, it shows a message and leaves the current list unchanged.
    ''' </summary>
    Public Sub ChargerTousLesEntretiens()
        Try
            ' This local path shadows the field fichierTexte. Both point to the file in the
            ' working directory.
            Dim fichierTexte As String = ".\touslesentretiens.txt"
            If Not File.Exists(fichierTexte) Then
                MsgBox("Aucun enregistrement trouvé pour le moment.", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' 🧹 Nettoyer la ListView
            ListView4.Items.Clear()

            ' 🏷️ Configuration de la ListView en mode Détails avec colonnes
            If ListView4.Columns.Count = 0 Then
                ListView4.View = View.Details
                ListView4.FullRowSelect = True
                ListView4.GridLines = True

                ListView4.Columns.Add("N°", 50, HorizontalAlignment.Left)
                ListView4.Columns.Add("Atelier", 220)
                ListView4.Columns.Add("Machine", 260)
                ListView4.Columns.Add("Type d'entretien", 300)
                ListView4.Columns.Add("Périodicité", 150)
                ListView4.Columns.Add("Date", 150)
            End If

            Dim lignesTriees As New List(Of Tuple(Of DateTime, String, Integer))
            Dim numLigne As Integer = -1

            ' 📄 Lire les lignes du fichier
            For Each ligne As String In File.ReadAllLines(fichierTexte, Encoding.UTF8)
                numLigne += 1
                ligne = ligne.Trim()
                ' Lines without "=" or with more than one "=" are skipped, so neither side may
                ' contain "=".
                If ligne = "" OrElse Not ligne.Contains("=") Then Continue For

                Dim parts = ligne.Split("="c)
                If parts.Length <> 2 Then Continue For

                Dim cleCode = parts(0).Trim()
                Dim cleDate = parts(1).Trim()

                Dim dateToParse As String = ""
                Dim periodicite As String = ""

                If cleDate.Contains(";") Then
                    Dim sousParts = cleDate.Split(";"c)
                    dateToParse = sousParts(0).Trim()
                    If sousParts.Length > 1 Then periodicite = sousParts(1).Trim()
                Else
                    dateToParse = cleDate
                End If

                Dim dateTemp As DateTime
                ' TryParse follows the current culture. A row whose date it cannot read is skipped
                ' without notice.
                If Not DateTime.TryParse(dateToParse, dateTemp) Then Continue For

                ' Rebuilds the line as "key = date;periodicity" with the date rewritten as
                ' dd/MM/yyyy, so the loop below can split it again the same way. For "Atelier
                ' 3;fraiseuse;usiner = date;30" the periodicity column gets 30.
                Dim affichage As String = cleCode & " = " & dateTemp.ToString("dd/MM/yyyy") & ";" & periodicite
                lignesTriees.Add(New Tuple(Of DateTime, String, Integer)(dateTemp, affichage, numLigne))
            Next

            ' 🔽 Tri par date croissante
            lignesTriees = lignesTriees.OrderBy(Function(x) x.Item1).ToList()

            ' OrderBy is stable, so rows with the same date keep their file order. Numbering
            ' starts at 1 after sorting.
            Dim compteur As Integer = 1

            Dim ligneTriee As Tuple(Of DateTime, String, Integer)
            For Each ligneTriee In lignesTriees
                Dim ligneTexte As String = ligneTriee.Item2
                Dim partsFinal = ligneTexte.Split("="c)
                If partsFinal.Length <> 2 Then Continue For

                Dim cleCode = partsFinal(0).Trim()
                Dim dateAffichee = partsFinal(1).Trim()

                Dim partsCode = cleCode.Split(";"c)
                ' Keys with fewer than three ";" parts are skipped. Parts after the third are
                ' ignored.
                If partsCode.Length < 3 Then Continue For

                Dim atelier = partsCode(0).Trim()
                Dim machine = partsCode(1).Trim()
                Dim typeEntretien = partsCode(2).Trim()

                ' Only rows of the workshop chosen in Form1.ComboBox1 are listed. The comparison
                ' is exact and case-sensitive.
                If atelier <> Form1.ComboBox1.Text Then Continue For

                Dim periodicite As String = ""
                Dim valeurDate As String = dateAffichee
                If dateAffichee.Contains(";") Then
                    Dim t = dateAffichee.Split(";"c)
                    valeurDate = t(0).Trim()
                    If t.Length > 1 Then periodicite = t(1).Trim()
                End If

                ' Créer un nouvel élément ListView
                Dim item As New ListViewItem(compteur.ToString())
                item.Tag = ligneTriee.Item3
                item.SubItems.Add(atelier)
                item.SubItems.Add(machine)
                item.SubItems.Add(typeEntretien)
                item.SubItems.Add(periodicite)
                item.SubItems.Add(valeurDate)

                ' Ajouter l'élément à la ListView
                ListView4.Items.Add(item)

                compteur += 1
            Next

            ' ✅ Sauvegarde pour la fonction de filtrage
            ' ✅ Sauvegarde de l'état original pour éviter les problèmes de filtre
            ListeOriginale = ListView4.Items.Cast(Of ListViewItem).Select(Function(x) CType(x.Clone(), ListViewItem)).ToList()

            Debug.WriteLine("Chargement terminé : " & ListView4.Items.Count & " entretiens trouvés pour l'atelier " & Form1.ComboBox1.Text)

        Catch ex As Exception
            MsgBox("Erreur lors du chargement du fichier : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private ListeOriginale As New List(Of ListViewItem)

    ''' <summary>
    ''' Rebuilds the list from ListeOriginale. It keeps rows of the selected workshop whose columns
    ''' contain texte, ignoring case. A blank texte keeps every row of that workshop.
    ''' </summary>
    Private Sub FiltrerListView(texte As String)
        ' When nothing has been loaded yet, the list is left as it is.
        If ListeOriginale Is Nothing OrElse ListeOriginale.Count = 0 Then
            Return
        End If

        ' On commence à mettre à jour la ListView
        ListView4.BeginUpdate()

        ' On efface les éléments existants
        ListView4.Items.Clear()

        ' Récupère l'atelier sélectionné dans le ComboBox (si ce n'est pas vide)
        Dim atelierSelectionne As String = Form1.ComboBox1.Text.Trim()

        ' Si le filtrage est vide, on ajoute tous les éléments (qui correspondent à l'atelier sélectionné)
        If String.IsNullOrWhiteSpace(texte) Then
            Dim itemsAFiltrer As ListViewItem() = ListeOriginale.Where(Function(it) it.SubItems(1).Text = atelierSelectionne).ToArray()
            ListView4.Items.AddRange(itemsAFiltrer)

            ' On termine l'update de la ListView
            ListView4.EndUpdate()

            ' Mise à jour des numéros de ligne (colonne "N°")
            For i As Integer = 0 To ListView4.Items.Count - 1
                ' The rows shown are the same objects held in ListeOriginale, not copies, so this
                ' renumbering also rewrites the N° stored there.
                ListView4.Items(i).Text = (i + 1).ToString()
            Next
        Else
            ' Si un texte est saisi, on filtre selon ce texte
            texte = texte.ToLowerInvariant()

            ' Filtrage sur l'atelier sélectionné et sur le texte
            Dim itemsFiltres = ListeOriginale.Where(Function(it)
                                                        ' On vérifie que l'élément correspond à l'atelier sélectionné
                                                        If it.SubItems(1).Text <> atelierSelectionne Then
                                                            ' Rows of another workshop are dropped first. The
                                                            ' text test then covers every column including N°,
                                                            ' so a digit in the filter also matches row numbers.
                                                            Return False
                                                        End If

                                                        ' Recherche du texte dans tous les sous-éléments
                                                        Return it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(
        Function(si) si.Text.ToLowerInvariant().Contains(texte)
    )
                                                    End Function).ToList()

            ' On ajoute les éléments filtrés à la ListView
            ListView4.Items.AddRange(itemsFiltres.ToArray())

            ' On termine l'update de la ListView
            ListView4.EndUpdate()

            ' Mise à jour des numéros de ligne (colonne "N°")
            For i As Integer = 0 To ListView4.Items.Count - 1
                ListView4.Items(i).Text = (i + 1).ToString()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists rows of the selected workshop whose date lies between the two pickers, sorted by
    ''' ascending date, and keeps clones of them in ListeOriginale for the text filter. If the file
    ''' is missing, it shows a message and leaves the list unchanged.
    ''' </summary>
    Private Sub FiltrerEntretiensParDate()
        Try
            Dim fichierTexte As String = ".\touslesentretiens.txt"
            If Not File.Exists(fichierTexte) Then
                MsgBox("Aucun enregistrement trouvé pour le moment.", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' 🧹 Nettoyer la ListView
            ListView4.Items.Clear()

            ' 🏷️ Configuration de la ListView en mode Détails avec colonnes
            If ListView4.Columns.Count = 0 Then
                ListView4.View = View.Details
                ListView4.FullRowSelect = True
                ListView4.GridLines = True

                ListView4.Columns.Add("N°", 50, HorizontalAlignment.Left)
                ListView4.Columns.Add("Atelier", 220)
                ListView4.Columns.Add("Machine", 260)
                ListView4.Columns.Add("Type d'entretien", 300)
                ListView4.Columns.Add("Périodicité", 150)
                ListView4.Columns.Add("Date", 150)
            End If

            ' ✅ Récupération des dates depuis les sélecteurs
            Dim dateMin As Date = DateTimePicker1.Value.Date
            ' .Date drops the time of day, so both bounds are whole days and the range includes
            ' both of them. If Du is after Au, no row passes.
            Dim dateMax As Date = DateTimePicker2.Value.Date

            ' ✅ Récupérer l'atelier sélectionné dans le ComboBox
            Dim atelierSelectionne As String = Form1.ComboBox1.Text.Trim()

            ' ✅ Liste pour stocker les lignes filtrées et triées
            Dim lignesTriees As New List(Of Tuple(Of DateTime, ListViewItem))

            Dim numLigne As Integer = -1

            ' ✅ Lecture ligne par ligne du fichier
            For Each ligne As String In File.ReadAllLines(fichierTexte, Encoding.UTF8)
                numLigne += 1
                ligne = ligne.Trim()
                If ligne = "" OrElse Not ligne.Contains("=") Then Continue For

                Dim parts = ligne.Split("="c)
                If parts.Length <> 2 Then Continue For

                Dim cleCode = parts(0).Trim() ' Ex: Atelier 3; fraiseuse; usiner
                Dim cleDate = parts(1).Trim() ' Ex: Date; périodicité

                Dim dateToParse As String = cleDate
                Dim periodicite As String = ""

                If cleDate.Contains(";") Then
                    Dim spl = cleDate.Split(";"c)
                    dateToParse = spl(0).Trim()
                    If spl.Length > 1 Then periodicite = spl(1).Trim()
                End If

                Dim dateEntretien As Date
                ' The same culture rule applies here, and an unreadable date drops the row.
                If Not DateTime.TryParse(dateToParse, dateEntretien) Then Continue For
                If dateEntretien < dateMin OrElse dateEntretien > dateMax Then Continue For

                ' ✅ Séparer la clé 'cleCode' pour extraire les informations nécessaires
                Dim codeParts = cleCode.Split(";"c)
                If codeParts.Length < 3 Then Continue For

                ' Extraction de l'atelier, de la machine et du type d'entretien
                Dim atelier As String = codeParts(0).Trim()

                ' ✅ Vérifier si l'atelier extrait est le même que celui sélectionné dans le ComboBox
                If atelier <> atelierSelectionne Then Continue For

                ' Si l'atelier correspond, on peut extraire les autres informations
                Dim machine As String = codeParts(1).Trim()
                Dim typeEntretien As String = codeParts(2).Trim()

                ' Création d'un élément de ListView
                ' Note: le numéro de la ligne sera ajouté plus tard
                Dim item As New ListViewItem("0") ' Le texte ici sera modifié plus tard
                item.Tag = numLigne
                item.SubItems.Add(atelier)
                item.SubItems.Add(machine)
                item.SubItems.Add(typeEntretien)
                item.SubItems.Add(periodicite)
                item.SubItems.Add(dateEntretien.ToString("dd/MM/yyyy"))

                ' Ajout de l'élément (avec la date à laquelle il est trié)
                lignesTriees.Add(New Tuple(Of DateTime, ListViewItem)(dateEntretien, item))
            Next

            ' ✅ Trier par date croissante
            lignesTriees = lignesTriees.OrderBy(Function(x) x.Item1).ToList()

            ' ✅ Ajouter les éléments triés à la ListView
            Dim compteur As Integer = 1
            For Each ligneTriee In lignesTriees
                ' Mise à jour du compteur pour le premier élément
                ligneTriee.Item2.Text = compteur.ToString() ' Mise à jour de la première colonne
                ListView4.Items.Add(ligneTriee.Item2) ' Ajout de l'élément à la ListView
                compteur += 1
            Next
            ListeOriginale = ListView4.Items.Cast(Of ListViewItem).Select(Function(x) CType(x.Clone(), ListViewItem)).ToList()

            Debug.WriteLine("✅ " & ListView4.Items.Count & " entretiens trouvés pour l’atelier '" & atelierSelectionne & "' entre " & dateMin & " et " & dateMax)

        Catch ex As Exception
            MsgBox("Erreur lors du filtrage : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


End Class
