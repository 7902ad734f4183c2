Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloOrdinario

    Private Sub ApriDataBase(ByVal StringaConnessione As String)
        Base = New ADODB.Connection
        Base.Open(StringaConnessione)
    End Sub

    ''' <summary>
    ''' True when every template, 1.pdf to 13.pdf, is in Cartella.
    ''' </summary>
    Private Function ControllaEsistenzaModelli(ByVal Cartella As String) As Boolean
        For Foglio As Integer = 1 To 13
            If Not System.IO.File.Exists(Cartella & "\" & Foglio & ".pdf") Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' An amount with Decimali decimals, padded on the left to Lunghezza characters, so that the
    ''' amounts in a column end at the same x in a fixed-width font. An empty value prints nothing,
    ''' and a value that is not a number is only padded.
    ''' </summary>
    Private Function FormattaADestra(ByVal Valore As String, ByVal Lunghezza As Integer, ByVal Decimali As Integer) As String
        If Len(Trim(Valore)) = 0 Then Return ""
        If IsNumeric(Valore) Then Valore = FormatNumber(CDbl(Valore), Decimali, TriState.True, TriState.False, TriState.False)
        Return Valore.PadLeft(Lunghezza)
    End Function

    ''' <summary>
    ''' "X" marks a box for True, and False leaves it blank.
    ''' </summary>
    Private Function DaBooleanAX(ByVal Valore As Boolean) As String
        If Valore Then Return "X"
        Return ""
    End Function

    ''' <summary>
    ''' Opens template Foglio.pdf for sheets 8 and 13, in the fixed-width font, with the header as
    ''' on sheets 4 to 12: the fiscal code, and MODULO in two boxes, a single character in the
    ''' right one.
    ''' </summary>
    Private Function ApriFoglio(ByVal Foglio As Integer, ByVal CF As String, ByVal MODULO As String) As PDFDocument4
        Dim doc As PDFDocument4 = New PDFDocument4Class
        doc.Open(PathModelli & "\" & Foglio & ".pdf", "")
        doc.UseFont(doc.AddFont("Lucida Console", False, False, False, False), 8)
        doc.ShowTextAt(128, 27, CF)
        If Len(MODULO) = 2 Then
            doc.ShowTextAt(544, 27, Mid(MODULO, 1, 1))
            doc.ShowTextAt(560, 27, Mid(MODULO, 2, 1))
        ElseIf Len(MODULO) = 1 Then
            doc.ShowTextAt(560, 27, MODULO)
        End If
        Return doc
    End Function

    ''' <summary>
    ''' Fills sheet 8 from template 8.pdf: slots 1 to 60 and 71 to 76, five to a row, then the five
    ''' rows of 12 boxes that F81 to F85 hold for the flag strings of slots 8, 36, 38, 42 and 48.
    ''' </summary>
    Public Sub CreaFoglio8(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal F81() As String, ByVal F82() As String, ByVal F83() As String, ByVal F84() As String, ByVal F85() As String)
        Dim doc As PDFDocument4 = ApriFoglio(8, CF, MODULO)
        Dim Riga As Integer
        Dim Colonna As Integer

        ' The flag strings print as their boxes below, not as text.
        Riga = 64
        Colonna = 0
        For Slot As Integer = 1 To 76
            Select Case Slot
                Case 8, 36, 38, 42, 48, 61 To 70
                Case Else
                    doc.ShowTextAt(137 + Colonna * 86, Riga, Dato(Slot))
                    Colonna = Colonna + 1
                    If Colonna = 5 Then
                        Colonna = 0
                        Riga = Riga + 24
                    End If
            End Select
        Next

        ' Each row of boxes is 24 below the one before, from 424; the boxes are 20 apart.
        Riga = 424
        For Each Caselle As String() In {F81, F82, F83, F84, F85}
            For a As Integer = 1 To 12
                doc.ShowTextAt(117 + a * 20, Riga, Caselle(a))
            Next a
            Riga = Riga + 24
        Next

        SalvaFile(doc)
    End Sub

    ''' <summary>
    ''' Fills sheet 13 from template 13.pdf: five blocks of 16 slots, from 1, 101, 201, 301 and
    ''' 401, each four rows of four.
    ''' </summary>
    Public Sub CreaFoglio13(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim doc As PDFDocument4 = ApriFoglio(13, CF, MODULO)
        Dim Riga As Integer

        ' Each block starts 150 below the one before, from 64; its rows are 30 apart.
        For Blocco As Integer = 0 To 4
            For i2 As Integer = 1 To 16
                Riga = 64 + Blocco * 150 + ((i2 - 1) \ 4) * 30
                doc.ShowTextAt(137 + ((i2 - 1) Mod 4) * 110, Riga, Dato(Blocco * 100 + i2))
            Next i2
        Next Blocco

        SalvaFile(doc)
    End Sub

End Class
