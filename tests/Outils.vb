Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports iTextSharp.text.pdf

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared helpers: a fresh working folder for each test, dates relative to today, the rows of a
''' list, the text of a PDF's pages, and answers to the windows that wait for the user.
''' </summary>
Public Module Outils

    Public Sub NouveauDossier(ini As String, entretiens As String)
        Dim dossier = Path.Combine(Path.GetTempPath(), "reparations-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Directory.SetCurrentDirectory(dossier)
        If ini IsNot Nothing Then File.WriteAllText("entretien.ini", ini, Encoding.UTF8)
        If entretiens IsNot Nothing Then File.WriteAllText("touslesentretiens.txt", entretiens, Encoding.UTF8)
    End Sub

    ''' <summary>Today moved by n days, written in the given format.</summary>
    Public Function Jour(n As Integer, Optional format As String = "dd/MM/yyyy") As String
        Return Date.Today.AddDays(n).ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Each row of the list as its first cells (all by default) joined by "|".</summary>
    Public Function Lignes(liste As ListView, Optional cellules As Integer = Integer.MaxValue) As List(Of String)
        Return liste.Items.Cast(Of ListViewItem)().Select(Function(it) String.Join("|",
            it.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(cellules).Select(Function(s) s.Text))).ToList()
    End Function

    ''' <summary>The raw content of each page, where iTextSharp writes its strings as they are.</summary>
    Public Function PagesPdf(chemin As String) As List(Of String)
        Dim lecteur As New PdfReader(chemin)
        Dim latin1 = Encoding.GetEncoding("iso-8859-1")
        Return Enumerable.Range(1, lecteur.NumberOfPages).Select(Function(p) latin1.GetString(lecteur.GetPageContent(p))).ToList()
    End Function

    ''' <summary>
    ''' Each time a window that fits shows up, during the modal loop of the click that follows,
    ''' runs action on it, up to the given number of windows.
    ''' </summary>
    Public Sub QuandOuverte(condition As Func(Of Form, Boolean), action As Action(Of Form), Optional fois As Integer = 1)
        Dim minuterie As New Timer With {.Interval = 100}
        AddHandler minuterie.Tick, Sub()
                                       Dim fenetre = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso condition(f))
                                       If fenetre Is Nothing Then Return
                                       fois -= 1
                                       If fois = 0 Then minuterie.Dispose()
                                       action(fenetre)
                                   End Sub
        minuterie.Start()
    End Sub

    ''' <summary>Answers the next message boxes; the list fills with the texts that they show.</summary>
    Public Function RepondreAuMessage(reponse As DialogResult, Optional fois As Integer = 1) As List(Of String)
        Dim textes As New List(Of String)
        QuandOuverte(Function(f) f.GetType().Name = "MessageBoxForm",
                     Sub(boite)
                         textes.Add(CStr(boite.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(boite)))
                         boite.DialogResult = reponse
                     End Sub, fois)
        Return textes
    End Function

    Public Function Ouvrir(Of T As {Form, New})() As T
        Dim fenetre As New T()
        fenetre.Show()
        Return fenetre
    End Function

    ''' <summary>A new default instance of Form1, the one that par_atelier reads, shown.</summary>
    Public Function NouveauForm1() As Form1
        Global.Reparations.My.MyProject.Forms.Form1 = Nothing
        Dim principal = Global.Reparations.My.MyProject.Forms.Form1
        principal.Show()
        Return principal
    End Function
End Module
