' Fills one page of a PDF form: opens the template "7.pdf" under PathModelli, writes text at fixed
' page coordinates and passes the document to SalvaFile. The tax code and the one- or
' two-character MODULO go in the header. Values from Dato (indices 571 to 746, with gaps) and from
' DatoG (1 to 67) fill the body, each at its own coordinate. The arrays are changed in place
' before printing: "0" codes become blank and DatoG flags become "X" or blank. Because arrays are
' reference types, the caller sees these changes after the call.
Partial Public Class clsStampaModelloOrdinario


    'Pagina 7 Dati Contabili
    Public Sub CreaFoglio7(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal DatoG() As String)

        Dim mDoc As PDFCreatorPilotLib.PDFDocument4

        Dim retValue As Integer
        Dim IndiceDatoG As Short

        Dim mA1 As String = ""           'primo carattere del protocollo
        Dim mA2 As String = ""           'secondo carattere del protocollo

        mDoc = New PDFCreatorPilotLib.PDFDocument4Class
        mDoc.SetLicenseData("Example Licensee", "YOUR-LICENSE-KEY")
        ' The template is opened from PathModelli joined with a backslash, so PathModelli is
        ' expected without a trailing separator.
        mDoc.Open(PathModelli & "\" & "7.pdf", "")

        ' AddFont returns a font index, and UseFont then selects it at size 8. Lucida Console is
        ' fixed-width, so the padded strings from FormattaADestra line up in columns.
        retValue = mDoc.AddFont("Lucida Console", False, False, False,
                                   False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)

        mDoc.UseFont(retValue, 8)

        '****REGIONE FISCALE
        mDoc.ShowTextAt(128, 27, CF)     ' codice fiscale sede_legale

        ' The two protocol boxes are right-aligned. For "12", '1' goes at x=544 and '2' at x=560.
        ' For "7", the single character goes at x=560. An empty value or one longer than two
        ' characters prints nothing.
        If Len(MODULO) = 2 Then
            mA1 = Mid(MODULO, 1, 1)
            mA2 = Mid(MODULO, 2, 1)
            mDoc.ShowTextAt(544, 27, mA1)    'primo carattere del protocollo 
            mDoc.ShowTextAt(560, 27, mA2)    'secondo carattere del protocollo 
        ElseIf Len(MODULO) = 1 Then
            mA1 = Mid(MODULO, 1, 1)
            mDoc.ShowTextAt(560, 27, mA1)    'primo carattere del protocollo 
        End If

        '****SEZIONE I.V.A. DERIVANTE DA CORRISPETTIVI
        If Dato(571) = "0" Then Dato(571) = ""
        ' Dato(571) was blanked just above when it was "0", so a zero code leaves its box empty.
        ' Any other value prints exactly as stored.
        mDoc.ShowTextAt(128, 76, Dato(571))     'vp.1
        ' Amounts in these sections all go through FormattaADestra with 13 and 2. The
        ' micro-imprese and used-furniture amounts use 11 and 2 instead.
        mDoc.ShowTextAt(167, 76, FormattaADestra(Dato(572), 13, 2))     'vp.2 
        mDoc.ShowTextAt(247, 76, FormattaADestra(Dato(573), 13, 2))     'vp.3 
        mDoc.ShowTextAt(336, 76, FormattaADestra(Dato(574), 13, 2))     'vp.4 
        mDoc.ShowTextAt(401, 76, FormattaADestra(Dato(575), 13, 2))     'vp.5 
        mDoc.ShowTextAt(481, 76, FormattaADestra(Dato(576), 13, 2))     'vp.6 
        '****SEZIONE I.V.A. - RIMBORSI FORFETARI CONTRIBUENTI MINIMI E FORFETARI
        mDoc.ShowTextAt(118, 112, FormattaADestra(Dato(577), 13, 2))     'vp.7 
        mDoc.ShowTextAt(202, 112, FormattaADestra(Dato(578), 13, 2))     'vp.8 
        mDoc.ShowTextAt(281, 112, FormattaADestra(Dato(579), 13, 2))     'vp.9 
        mDoc.ShowTextAt(360, 112, FormattaADestra(Dato(580), 13, 2))     'vp.10
        '****SEZIONE I.V.A. CORRISPETTIVI E RIMBORSI
        If Dato(581) = "0" Then Dato(581) = ""
        mDoc.ShowTextAt(128, 149, Dato(581))     'vp.11
        mDoc.ShowTextAt(167, 149, FormattaADestra(Dato(582), 13, 2))     'vp.12
        mDoc.ShowTextAt(247, 149, FormattaADestra(Dato(583), 13, 2))     'vp.13
        mDoc.ShowTextAt(336, 149, FormattaADestra(Dato(584), 13, 2))     'vp.14
        mDoc.ShowTextAt(401, 149, FormattaADestra(Dato(585), 13, 2))     'vp.15
        mDoc.ShowTextAt(481, 149, FormattaADestra(Dato(586), 13, 2))     'vp.16
        mDoc.ShowTextAt(118, 184, FormattaADestra(Dato(587), 13, 2))     'vp.17
        mDoc.ShowTextAt(202, 184, FormattaADestra(Dato(588), 13, 2))     'vp.18
        mDoc.ShowTextAt(281, 184, FormattaADestra(Dato(589), 13, 2))     'vp.19
        mDoc.ShowTextAt(360, 184, FormattaADestra(Dato(590), 13, 2))     'vp.20

        '****SEZIONE I. V. A. - CONTRIBUENTI FORFETARI - REGIME AGRICOLO COMPENSATIVO
        mDoc.ShowTextAt(118, 231, FormattaADestra(Dato(591), 13, 2))     'vp.21
        mDoc.ShowTextAt(199, 231, FormattaADestra(Dato(592), 13, 2))     'vp.22
        ' vp.23 reads Dato(595), so Dato(593) and Dato(594) are never printed on this page.
        mDoc.ShowTextAt(339, 231, Dato(595))     'vp.23
        If Dato(596) = "0" Then Dato(596) = ""
        mDoc.ShowTextAt(536, 231, Dato(596))     'vp.24

        '****SEZIONE I. V. A. - ULTERIORI DATI
        mDoc.ShowTextAt(128, 267, FormattaADestra(Dato(597), 13, 2))     'vp.25
        mDoc.ShowTextAt(186, 267, FormattaADestra(Dato(598), 13, 2))     'vp.26
        mDoc.ShowTextAt(258, 267, FormattaADestra(Dato(599), 13, 2))     'vp.27
        mDoc.ShowTextAt(328, 267, FormattaADestra(Dato(600), 13, 2))     'vp.28
        mDoc.ShowTextAt(410, 267, FormattaADestra(Dato(601), 13, 2))     'vp.29
        mDoc.ShowTextAt(488, 267, FormattaADestra(Dato(602), 13, 2))     'vp.30


        '****SEZIONE REDDITI CONTRIBUENTI FORFETARI
        mDoc.ShowTextAt(134, 292, Dato(611))     'vp.31
        If Dato(612) = "0" Then Dato(612) = ""
        mDoc.ShowTextAt(380, 292, DaBooleanAX(Dato(612)))    'vp.32
        If Dato(613) = "0" Then Dato(613) = ""
        mDoc.ShowTextAt(468, 292, DaBooleanAX(Dato(613)))    'vp.33

        '****SEZIONE REGIME PARTICOLARE AGRICOLTURA
        For IndiceDatoG = 1 To 67
            ' The grid cells are normalised before any printing. In the first group, a "0" becomes
            ' blank; these are the cells at x=435, 473 and 500 of each row. In the second group
            ' are the flag cells: x=140 on the first row and x=545 on the other rows.
            Select Case IndiceDatoG
                Case 3, 7, 8, 9, 15, 16, 17, 23, 24, 25, 31, 32, 33, 39, 40, 41, 47, 48, 49, 55, 56, 57, 63, 64, 65
                    If DatoG(IndiceDatoG) = "0" Then DatoG(IndiceDatoG) = ""
                Case 1, 10, 18, 26, 34, 42, 50, 58, 66
                    ' Len returns an Integer, so "0" is converted to a number here and the test
                    ' means the cell is not empty. Empty cells and cells already holding "X" are
                    ' left as they are.
                    If Len(DatoG(IndiceDatoG)) > "0" Then
                        If DatoG(IndiceDatoG) <> "X" Then
                            ' Under late binding the string is converted to Boolean. "True" or a
                            ' nonzero number such as "1" gives "X", while "False" or "0" gives
                            ' blank. Any other text raises InvalidCastException.
                            If DatoG(IndiceDatoG) = True Then
                                DatoG(IndiceDatoG) = "X"
                            Else
                                DatoG(IndiceDatoG) = ""
                            End If
                        End If
                    End If
            End Select
        Next

        ' The first grid row (y=328) holds DatoG 1 to 3 and the second (y=340) holds 4 to 10.
        ' After that, each row of 8 steps y by 12, from 11 to 18 at y=364... up to 59 to 66 at
        ' y=424. DatoG(67) stands alone at y=437.
        mDoc.ShowTextAt(140, 328, DatoG(1))
        mDoc.ShowTextAt(242, 328, DatoG(2))
        mDoc.ShowTextAt(435, 328, DatoG(3))
        mDoc.ShowTextAt(140, 340, DatoG(4))
        mDoc.ShowTextAt(214, 340, DatoG(5))
        mDoc.ShowTextAt(242, 340, DatoG(6))
        mDoc.ShowTextAt(435, 340, DatoG(7))
        mDoc.ShowTextAt(473, 340, DatoG(8))
        ' The x=500 column uses FormattaADestra with 1 and 3, unlike the 13 and 2 used for the
        ' amounts above.
        mDoc.ShowTextAt(500, 340, FormattaADestra(DatoG(9), 1, 3))
        mDoc.ShowTextAt(545, 340, DatoG(10))
        mDoc.ShowTextAt(140, 352, DatoG(11))
        mDoc.ShowTextAt(176, 352, DatoG(12))
        mDoc.ShowTextAt(214, 352, DatoG(13))
        mDoc.ShowTextAt(242, 352, DatoG(14))
        mDoc.ShowTextAt(435, 352, DatoG(15))
        mDoc.ShowTextAt(473, 352, DatoG(16))
        mDoc.ShowTextAt(500, 352, FormattaADestra(DatoG(17), 1, 3))
        mDoc.ShowTextAt(545, 352, DatoG(18))
        mDoc.ShowTextAt(140, 364, DatoG(19))
        mDoc.ShowTextAt(176, 364, DatoG(20))
        mDoc.ShowTextAt(214, 364, DatoG(21))
        mDoc.ShowTextAt(242, 364, DatoG(22))
        mDoc.ShowTextAt(435, 364, DatoG(23))
        mDoc.ShowTextAt(473, 364, DatoG(24))
        mDoc.ShowTextAt(500, 364, FormattaADestra(DatoG(25), 1, 3))
        mDoc.ShowTextAt(545, 364, DatoG(26))
        mDoc.ShowTextAt(140, 376, DatoG(27))
        mDoc.ShowTextAt(176, 376, DatoG(28))
        mDoc.ShowTextAt(214, 376, DatoG(29))
        mDoc.ShowTextAt(242, 376, DatoG(30))
        mDoc.ShowTextAt(435, 376, DatoG(31))
        mDoc.ShowTextAt(473, 376, DatoG(32))
        mDoc.ShowTextAt(500, 376, FormattaADestra(DatoG(33), 1, 3))
        mDoc.ShowTextAt(545, 376, DatoG(34))
        mDoc.ShowTextAt(140, 388, DatoG(35))
        mDoc.ShowTextAt(176, 388, DatoG(36))
        mDoc.ShowTextAt(214, 388, DatoG(37))
        mDoc.ShowTextAt(242, 388, DatoG(38))
        mDoc.ShowTextAt(435, 388, DatoG(39))
        mDoc.ShowTextAt(473, 388, DatoG(40))
        mDoc.ShowTextAt(500, 388, FormattaADestra(DatoG(41), 1, 3))
        mDoc.ShowTextAt(545, 388, DatoG(42))
        mDoc.ShowTextAt(140, 400, DatoG(43))
        mDoc.ShowTextAt(176, 400, DatoG(44))
        mDoc.ShowTextAt(214, 400, DatoG(45))
        mDoc.ShowTextAt(242, 400, DatoG(46))
        mDoc.ShowTextAt(435, 400, DatoG(47))
        mDoc.ShowTextAt(473, 400, DatoG(48))
        mDoc.ShowTextAt(500, 400, FormattaADestra(DatoG(49), 1, 3))
        mDoc.ShowTextAt(545, 400, DatoG(50))
        mDoc.ShowTextAt(140, 412, DatoG(51))
        mDoc.ShowTextAt(176, 412, DatoG(52))
        mDoc.ShowTextAt(214, 412, DatoG(53))
        mDoc.ShowTextAt(242, 412, DatoG(54))
        mDoc.ShowTextAt(435, 412, DatoG(55))
        mDoc.ShowTextAt(473, 412, DatoG(56))
        mDoc.ShowTextAt(500, 412, FormattaADestra(DatoG(57), 1, 3))
        mDoc.ShowTextAt(545, 412, DatoG(58))
        mDoc.ShowTextAt(140, 424, DatoG(59))
        mDoc.ShowTextAt(176, 424, DatoG(60))
        mDoc.ShowTextAt(214, 424, DatoG(61))
        mDoc.ShowTextAt(242, 424, DatoG(62))
        mDoc.ShowTextAt(435, 424, DatoG(63))
        mDoc.ShowTextAt(473, 424, DatoG(64))
        mDoc.ShowTextAt(500, 424, FormattaADestra(DatoG(65), 1, 3))
        mDoc.ShowTextAt(545, 424, DatoG(66))
        ' DatoG(67) is the only value in the grid section outside the 8-column pattern, and it is
        ' printed without normalisation.
        mDoc.ShowTextAt(388, 437, DatoG(67))

        '****SEZIONE REGIME DELLE "MICRO IMPRESE"
        mDoc.ShowTextAt(130, 458, Dato(701))
        ' Codes 702 and 703 are blanked when "0", but 701, 705 and 707 are printed as given.
        If Dato(702) = "0" Then Dato(702) = ""
        mDoc.ShowTextAt(221, 458, Dato(702))
        If Dato(703) = "0" Then Dato(703) = ""
        mDoc.ShowTextAt(296, 458, Dato(703))
        mDoc.ShowTextAt(348, 458, FormattaADestra(Dato(704), 11, 2))
        mDoc.ShowTextAt(130, 484, Dato(705))
        ' Unlike 612 and 613, Dato(706) goes to DaBooleanAX without first being blanked when "0".
        mDoc.ShowTextAt(348, 484, DaBooleanAX(Dato(706)))
        mDoc.ShowTextAt(130, 520, Dato(707))

        '****SEZIONE REGIME SPECIALE ALIQUOTE I.V.A. MOBILI USATI
        mDoc.ShowTextAt(130, 542, Dato(708))
        mDoc.ShowTextAt(223, 542, Dato(709))
        mDoc.ShowTextAt(295, 542, Dato(710))
        mDoc.ShowTextAt(354, 542, FormattaADestra(Dato(711), 11, 2))
        mDoc.ShowTextAt(130, 568, Dato(712))
        ' Dato(713) is converted through DaBooleanAX, again with no prior "0" blanking.
        mDoc.ShowTextAt(353, 568, DaBooleanAX(Dato(713)))

        '****SEZIONE PRODOTTI AGRICOLI E ITTICI DA TERZI
        mDoc.ShowTextAt(130, 604, Dato(741))
        mDoc.ShowTextAt(168, 604, Dato(742))
        mDoc.ShowTextAt(262, 604, Dato(743))
        mDoc.ShowTextAt(299, 604, Dato(744))
        mDoc.ShowTextAt(393, 604, Dato(745))
        mDoc.ShowTextAt(429, 604, Dato(746))

        ' SalvaFile receives the document object. Nothing in this method saves or closes it
        ' directly.
        SalvaFile(mDoc)

    End Sub


End Class
