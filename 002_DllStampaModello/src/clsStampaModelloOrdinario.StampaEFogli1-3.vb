' Fills the PDF templates 1.pdf, 2.pdf and 3.pdf from PathModelli with text at fixed page
' positions, then merges the filled pages into one output PDF. Each CreaFoglio call opens its
' template, writes its Dato values and hands the page to SalvaFile. SalvaFile saves the page under
' a clock-derived name in the temp folder and records the path in FrmL's list.
' StampaDefinitivamente must run after the sheets are made: it sorts and reads that list, joins
' the files in list order and closes FrmL and frmProg. Pagine and frmProg carry the progress shown
' across both phases, and Prova switches the sheets to test values.
Imports System.Windows.Forms
Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloOrdinario

    ''' <summary>
    ''' Merged output document. The CreaFoglio methods each declare a local of the same name, so
    ''' only StampaDefinitivamente sets this field.
    ''' </summary>
    Dim PDFPrincipale As PDFDocument4
    Dim StrTmp As String = System.IO.Path.GetTempPath()
    Dim PathModelli As String
    ''' <summary>
    ''' Its lstvLista gets one item per saved sheet, with the temp file path as text and the add
    ''' position as a subitem. StampaDefinitivamente closes and disposes the form at the end.
    ''' </summary>
    Private FrmL As New frmLista
    ''' <summary>
    ''' Progress counter. It counts saved sheets in phase 1, then is reset to count appended files
    ''' in phase 2.
    ''' </summary>
    Dim Pagine As Long
    Dim frmProg As frmProgresso
    ''' <summary>
    ''' FIRMA is printed in the signature boxes of sheets 1 and 3; FIRMAINT is printed only on sheet
    ''' 1.
    ''' </summary>
    Dim FIRMA As String
    Dim FIRMAINT As String
    Dim Base As ADODB.Connection
    ''' <summary>
    ''' Test mode. When set, SvuotaCampi writes each slot's index instead of clearing it, and the
    ''' check-box fields on sheets 1 and 3 are forced to "1".
    ''' </summary>
    Dim Prova As Boolean
    Dim IDs As String
    Dim FiltroSingoloProgressivo As String = ""
    ' Company data, read once and printed on sheets 1 to 3. The codes are split one character per
    ' slot from index 1.
    Dim CFAZ(16) As String
    Dim CFSPEZZATO(16) As String
    Dim CFAZINTERO As String = ""
    Dim DENOMINAZIONEAZ As String = ""
    Dim NOMEAZ As String = ""
    Dim TELAZ As String = ""
    Dim EMAILAZ As String = ""
    Dim CFINTERMEDIARIO As String = ""


    Public Sub StampaDefinitivamente(Optional NomeFile As String = "", Optional CartellaDestinazioneSingoliFile As String = "", Optional StampaSingola As Boolean = False)
        Dim Cartella As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim C As Integer = 1
        Dim Rtmp As String = ""


        ' On any runtime error, control jumps to Gestione. Unless GestioneERRORE returns "N",
        ' execution resumes at the statement after the one that failed; otherwise the Sub ends.
        On Error GoTo Gestione
        Pagine = Pagine + 1
        frmProg.Text = "Creazione file PDF in corso, attendere  (2/2).... "

        Cartella = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Dim PathTMP As String

        Dim NomeFI As String = NomeFile
        ' With no name, or with a name but no destination folder, the output is
        ' Modello_CU_2019.pdf on the desktop. Otherwise it is NomeFile plus .pdf in the given
        ' folder.
        If Len(NomeFile) = 0 Then
            NomeFile = Cartella & "\Modello_CU_2019.pdf"
        Else
            If CartellaDestinazioneSingoliFile = "" Then
                NomeFile = Cartella & "\Modello_CU_2019.pdf"
            Else
                NomeFile = CartellaDestinazioneSingoliFile & "\" & NomeFile & ".pdf"
            End If
        End If
        NomeFI = NomeFile

        ' NomeFI keeps the first choice, so every try is built from the same base. If
        ' Modello_CU_2019.pdf exists, the next tries are "Modello_CU_2019- Copia(1).pdf", then "-
        ' Copia(2)", until a name is free.
        Do While System.IO.File.Exists(NomeFile)

            Rtmp = System.IO.Path.GetFileName(NomeFI)
            Rtmp = Replace(Rtmp, ".pdf", "")


            PathTMP = System.IO.Path.GetDirectoryName(NomeFI) & "\"

            NomeFile = PathTMP & Rtmp & "- Copia(" & C & ").pdf"

            C = C + 1
        Loop


        FrmL.OrdinaLista()


        ' With no saved sheets there is nothing to merge: both forms are closed and no file is
        ' written.
        If FrmL.lstvLista.Items.Count = 0 Then
            MsgBox("Nessuna stampa creata", vbInformation, "Controllo:")
            FrmL.Close()
            FrmL.Dispose()
            If Not frmProg Is Nothing Then frmProg.Close()
            Exit Sub
        End If
        Pagine = 0
        PDFPrincipale = New PDFDocument4
        PDFPrincipale.SetLicenseData("Example Licensee", "XXXXX-XXXXX-XXXXX-XXXXX")


        ' The first listed file becomes the base document, and each later one is appended to it
        ' one second apart, with the running count shown in the progress title.
        PDFPrincipale.Open(FrmL.lstvLista.Items(0).Text, "")
        For C = 1 To FrmL.lstvLista.Items.Count - 1
            PDFPrincipale.Append(FrmL.lstvLista.Items(C).Text, "")
            Threading.Thread.Sleep(1000)
            Pagine = Pagine + 1
            frmProg.Text = "Creazione file PDF in corso, attendere (2/2).... " & Pagine.ToString
            frmProg.Refresh()
        Next C

        PDFPrincipale.SaveToFile(NomeFile, False)

        FrmL.Close()
        FrmL.Dispose()


        frmProg.Close()
        frmProg.Dispose()

        ' In single-file mode the confirmation box is skipped.
        If StampaSingola = False Then
            MsgBox("Il file PDF è stato salvato nella cartella " & NomeFile & ".", vbInformation, "Creazione file ultimata")
        End If
        Exit Sub

' Same handling as above: resume after the failing statement unless the handler answers "N".
Gestione:
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - StampaDefinitivamente", False) <> "N" Then Resume Next
    End Sub
    ''' <summary>
    ''' Saves one finished sheet to the temp folder, registers its path for the merge and advances
    ''' the phase-1 progress.
    ''' </summary>
    Private Sub SalvaFile(ByVal FileP As PDFDocument4)
        Dim NomeFile As String = ""
        Dim F As New ListViewItem
        Dim S As New ListViewItem.ListViewSubItem

        On Error GoTo Gestione
        ' The name is the current date and time as text, with slashes, backslashes, colons, dots
        ' and spaces removed, followed by PDF00.pdf. A file already at that path is deleted first.
        NomeFile = Now
        NomeFile = Replace(NomeFile, "/", "")
        NomeFile = Replace(NomeFile, "\", "")
        NomeFile = Replace(NomeFile, ":", "")
        NomeFile = Replace(NomeFile, ".", "")
        NomeFile = Replace(NomeFile, " ", "")

        NomeFile = Trim(NomeFile) & "PDF00.pdf"
        NomeFile = StrTmp & "\" & NomeFile
        If System.IO.File.Exists(NomeFile) Then Kill(NomeFile)

        FileP.SaveToFile(NomeFile, False)

        F.Text = NomeFile
        ' The subitem holds the item count before this add, zero-padded to three digits: the first
        ' sheet gets 000, the eleventh 010.
        S.Text = Format(FrmL.lstvLista.Items.Count, "000")
        F.SubItems.Add(S)
        FrmL.lstvLista.Items.Add(F)

        ' A save that failed makes no file, so the wait ends after 5 seconds.
        Dim Scadenza As Date = Now.AddSeconds(5)
        Do While System.IO.File.Exists(NomeFile) = False And Now < Scadenza
        Loop
        ' The pause keeps consecutive saves at least a second apart, so the next clock-derived
        ' name differs from this one when the time text includes seconds.
        Threading.Thread.Sleep(1000)
        Pagine = Pagine + 1
        frmProg.Text = "Stampa in corso, attendere (1/2).... " & Pagine.ToString
        frmProg.Refresh()
        Exit Sub

Gestione:
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - SalvaFile", False) <> "N" Then Resume Next
    End Sub

    ''' <summary>
    ''' Resets DatoS(Da) through DatoS(L) inclusive in the caller's array. In test mode each slot
    ''' gets its own index as text, so a printed sheet shows which index lands in which box. If Da
    ''' &gt; L nothing changes. Any exception, such as an index past the array end, is swallowed,
    ''' and slots already written keep their new values.
    ''' </summary>
    Private Sub SvuotaCampi(ByVal DatoS() As String, ByVal Da As Short, ByVal L As Short)
        Dim C As Short

        Try
            If Prova Then
                For C = Da To L
                    DatoS(C) = C.ToString
                Next
            Else
                For C = Da To L
                    DatoS(C) = ""
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Sheet 1 reads Dato from index 1 and both code arrays from index 1. The page is saved only
    ''' when Dato(4) has text.
    ''' </summary>
    Public Sub CreaFoglio1(ByVal Dato() As String, ByVal CFAZSPEZZATO() As String, ByVal RCFSPEZZATO() As String)
        Dim PDFPrincipale As New PDFDocument4
        Dim C As Integer
        Dim I As Integer

        ' An empty Dato(4) means no page, no temp file and no list entry for this sheet.
        If Len(Dato(4)) = 0 Then Exit Sub


        PDFPrincipale.SetLicenseData("Example Licensee", "XXXXX-XXXXX-XXXXX-XXXXX")

        PDFPrincipale.Open(PathModelli & "\1.pdf", "")
        ' C first holds the font handle from AddFont. It is free to reuse as the loop counter once
        ' UseFont has selected the font at size 8.
        C = PDFPrincipale.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDFPrincipale.UseFont(C, 8)
        I = 337
        '----------CODICE FISCALE
        For C = 1 To 16
            PDFPrincipale.ShowTextAt(I, 111, CFAZSPEZZATO(C))
            I = I + 14
        Next
        PDFPrincipale.ShowTextAt(180, 143, Dato(1))
        PDFPrincipale.ShowTextAt(355, 143, Dato(2))
        PDFPrincipale.ShowTextAt(485, 143, Dato(3))
        PDFPrincipale.ShowTextAt(121, 180, Dato(4))
        PDFPrincipale.ShowTextAt(121, 216, Dato(5))
        PDFPrincipale.ShowTextAt(360, 216, Dato(6))
        PDFPrincipale.ShowTextAt(121, 254, Dato(7))
        PDFPrincipale.ShowTextAt(249, 254, Dato(8))
        '------------ TELEFONO
        PDFPrincipale.ShowTextAt(121, 290, Dato(9))
        PDFPrincipale.ShowTextAt(339, 290, Dato(10))

        '------------- COMUNI
        I = 409
        ' Eleven characters of RCFSPEZZATO, from x 409 to 549 in steps of 14, on the same line as
        ' the phone fields.
        For C = 1 To 11
            PDFPrincipale.ShowTextAt(I, 290, RCFSPEZZATO(C))
            I = I + 14
        Next

        PDFPrincipale.ShowTextAt(121, 324, Dato(12))
        PDFPrincipale.ShowTextAt(358, 324, Dato(13))
        PDFPrincipale.ShowTextAt(135, 361, Dato(14))
        ' The check box is forced on in test mode, and an empty value is treated as "0" before
        ' DaBooleanAX turns it into the printed mark.
        If Prova Then Dato(15) = "1"
        If Len(Dato(15)) = 0 Then Dato(15) = "0"

        PDFPrincipale.ShowTextAt(260, 361, DaBooleanAX(Dato(15)))
        PDFPrincipale.ShowTextAt(377, 361, FIRMA) 'Firma dichiarante
        PDFPrincipale.ShowTextAt(222, 394, Dato(17))

        PDFPrincipale.ShowTextAt(550, 419, Dato(18))

        PDFPrincipale.ShowTextAt(178, 445, Dato(19))
        PDFPrincipale.ShowTextAt(200, 445, Dato(20))
        PDFPrincipale.ShowTextAt(230, 445, Dato(21))

        PDFPrincipale.ShowTextAt(377, 445, FIRMAINT) ' Firma incaricato
        SalvaFile(PDFPrincipale)
    End Sub

    ''' <summary>
    ''' Unlike sheet 1, this sheet has no empty-field check, so every call saves a page.
    ''' </summary>
    Public Sub CreaFoglio2(ByVal Dato() As String, ByVal CFAZSPEZZATO() As String)
        Dim PDFPrincipale As New PDFDocument4
        Dim C As Integer
        Dim I As Integer

        PDFPrincipale.SetLicenseData("Example Licensee", "XXXXX-XXXXX-XXXXX-XXXXX")



        PDFPrincipale.Open(PathModelli & "\2.pdf", "")
        C = PDFPrincipale.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDFPrincipale.UseFont(C, 8)

        'SALTO CASELLE CODICE FISCALE
        I = 120
        ' Sixteen tax-code characters, one per box, from x 120 to 330 at y 158.
        For C = 1 To 16
            PDFPrincipale.ShowTextAt(I, 158, CFAZSPEZZATO(C))
            I = I + 14
        Next

        PDFPrincipale.ShowTextAt(120, 193, Dato(1))
        PDFPrincipale.ShowTextAt(280, 193, Dato(2))

        PDFPrincipale.ShowTextAt(255, 266, Dato(3))
        PDFPrincipale.ShowTextAt(480, 266, Dato(4))

        PDFPrincipale.ShowTextAt(294, 325, Dato(5))
        PDFPrincipale.ShowTextAt(488, 325, Dato(6))

        PDFPrincipale.ShowTextAt(120, 360, Dato(7))
        PDFPrincipale.ShowTextAt(281, 360, Dato(8))

        PDFPrincipale.ShowTextAt(363, 432, Dato(9))

        SalvaFile(PDFPrincipale)

    End Sub
    ''' <summary>
    ''' Sheet 3 is the only sheet that prints Dato(0), placed at the top of the page.
    ''' </summary>
    Public Sub CreaFoglio3(ByVal Dato() As String)
        Dim PDFPrincipale As New PDFDocument4
        Dim C As Integer
        PDFPrincipale.SetLicenseData("Example Licensee", "XXXXX-XXXXX-XXXXX-XXXXX")



        PDFPrincipale.Open(PathModelli & "\3.pdf", "")
        C = PDFPrincipale.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDFPrincipale.UseFont(C, 8)

        PDFPrincipale.ShowTextAt(475, 73, Dato(0))
        PDFPrincipale.ShowTextAt(127, 146, Dato(1))
        PDFPrincipale.ShowTextAt(270, 146, Dato(2))
        PDFPrincipale.ShowTextAt(443, 146, Dato(3))
        PDFPrincipale.ShowTextAt(127, 168, Dato(4))
        PDFPrincipale.ShowTextAt(321, 168, Dato(5))
        PDFPrincipale.ShowTextAt(351, 168, Dato(6))
        PDFPrincipale.ShowTextAt(401, 168, Dato(7))

        PDFPrincipale.ShowTextAt(127, 195, Dato(8))
        PDFPrincipale.ShowTextAt(270, 195, Dato(9))
        PDFPrincipale.ShowTextAt(478, 195, Dato(10))
        PDFPrincipale.ShowTextAt(526, 195, Dato(11))
        PDFPrincipale.ShowTextAt(127, 218, Dato(12))
        PDFPrincipale.ShowTextAt(270, 218, Dato(13))
        PDFPrincipale.ShowTextAt(443, 218, Dato(14))
        PDFPrincipale.ShowTextAt(127, 255, Dato(15))
        PDFPrincipale.ShowTextAt(152, 255, Dato(16))
        PDFPrincipale.ShowTextAt(172, 255, Dato(17))
        PDFPrincipale.ShowTextAt(192, 255, Dato(18))
        PDFPrincipale.ShowTextAt(235, 255, Dato(19))
        PDFPrincipale.ShowTextAt(365, 255, Dato(20))
        PDFPrincipale.ShowTextAt(445, 255, Dato(21))
        ' A value of "0" in this field prints as a blank box.
        If Dato(22) = "0" Then Dato(22) = ""
        PDFPrincipale.ShowTextAt(488, 255, Dato(22))
        PDFPrincipale.ShowTextAt(532, 255, Dato(23))

        PDFPrincipale.ShowTextAt(127, 291, Dato(24))
        PDFPrincipale.ShowTextAt(444, 291, Dato(25))
        PDFPrincipale.ShowTextAt(472, 291, Dato(26))
        PDFPrincipale.ShowTextAt(519, 291, Dato(27))
        PDFPrincipale.ShowTextAt(127, 325, Dato(28))
        PDFPrincipale.ShowTextAt(444, 325, Dato(29))
        PDFPrincipale.ShowTextAt(472, 325, Dato(30))
        PDFPrincipale.ShowTextAt(519, 325, Dato(31))

        PDFPrincipale.ShowTextAt(127, 362, Dato(32))

        PDFPrincipale.ShowTextAt(127, 400, Dato(33))
        PDFPrincipale.ShowTextAt(268, 400, Dato(34))
        PDFPrincipale.ShowTextAt(127, 434, Dato(35))
        ' Same check-box rule as sheet 1: forced on in test mode, with empty read as "0".
        If Prova Then Dato(36) = "1"
        If Len(Dato(36)) = 0 Then Dato(36) = "0"
        PDFPrincipale.ShowTextAt(482, 434, DaBooleanAX(Dato(36)))
        PDFPrincipale.ShowTextAt(530, 434, Dato(37))
        PDFPrincipale.ShowTextAt(132, 471, Dato(38))
        PDFPrincipale.ShowTextAt(157, 471, Dato(39))
        PDFPrincipale.ShowTextAt(175, 471, Dato(40))
        PDFPrincipale.ShowTextAt(228, 471, FIRMA) 'FIRMA
        SalvaFile(PDFPrincipale)

    End Sub
End Class
