' Fills page 4 of a printable model: it opens the template "4.pdf" from PathModelli, writes the
' fiscal code, the module number and the values from Dato at fixed coordinates in an 8-point
' "Lucida Console" font, and then passes the document to SalvaFile. Each Dato index feeds one
' field, shown by the numeric code in the trailing comment. Amounts go through FormattaADestra,
' flags through DaBooleanAX, and dates are split into day, month and year cells. When Prova is
' true, several entries are overwritten with sample values before printing.
Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloOrdinario

    Public Sub CreaFoglio4(Dato() As String, PROGRESSIVO As String, MODULO As String, CF As String)
        ' A new document object is created on every call, so each call yields one independently
        ' filled page; PROGRESSIVO is not read anywhere in this method.
        Dim DocumentoPDF As PDFDocument4 = New PDFDocument4
        Dim IdFont As Integer
        Dim Cel1 As String = ""
        Dim Cel2 As String = ""

        ' Licence data is set first, before the template is opened or any text is placed.
        DocumentoPDF.SetLicenseData("Example Licensee", "LICENSE-KEY-PLACEHOLDER")

        DocumentoPDF.Open(PathModelli + "\4.pdf")

        IdFont = DocumentoPDF.AddFont("Lucida Console")

        ' The font is selected once here, so every ShowTextAt below uses the same face and size.
        DocumentoPDF.UseFont(IdFont, 8)

        DocumentoPDF.ShowTextAt(128, 27, CF)

        ' The module number fills two single-character boxes. "12" puts "1" at x 544 and "2" at x
        ' 560. "7" goes only into the right box at 560. An empty value, or one longer than two
        ' characters, prints nothing.
        If Len(MODULO) = 2 Then
            Cel1 = Mid(MODULO, 1, 1)
            Cel2 = Mid(MODULO, 2, 1)
            DocumentoPDF.ShowTextAt(544, 27, Cel1)
            DocumentoPDF.ShowTextAt(560, 27, Cel2)
        Else
            If Len(MODULO) = 1 Then
                Cel1 = Mid(MODULO, 1, 1)
                DocumentoPDF.ShowTextAt(560, 27, Cel1)
            End If
        End If

        ' IMPONIBILI

        DocumentoPDF.ShowTextAt(132, 101, FormattaADestra(Dato(1), 18, 2))           '1021
        ' The second argument to FormattaADestra varies by field: 18 for these and the IMPORTO
        ' amounts, 13 for most rows, and 11 for the 1501–1516 rows.
        DocumentoPDF.ShowTextAt(242, 101, FormattaADestra(Dato(2), 18, 2))           '1022
        DocumentoPDF.ShowTextAt(352, 101, FormattaADestra(Dato(3), 18, 2))           '1023
        DocumentoPDF.ShowTextAt(462, 101, FormattaADestra(Dato(4), 18, 2))           '1024

        DocumentoPDF.ShowTextAt(132, 148, FormattaADestra(Dato(5), 18, 2))           '1025
        ' Only the exact string "0" is blanked so the box stays empty. Text such as "00" would
        ' still print. Dato is an array, so this change is also seen by the caller.
        If Dato(6) = "0" Then Dato(6) = ""
        DocumentoPDF.ShowTextAt(242, 148, Dato(6))                                    '1026

        If Dato(7) = "0" Then Dato(7) = ""
        DocumentoPDF.ShowTextAt(290, 148, Dato(7))                                    '1027

        ' In Prova mode the date is forced to the current moment, so the date cells always show
        ' something.
        If Prova Then Dato(8) = Now
        If Len(Dato(8)) > 0 Then
            ' Text that is non-empty but not a valid date is skipped silently, leaving all three
            ' cells blank.
            If IsDate(Dato(8)) Then
                ' Day and month are padded to two digits. For example, 5 March 2014 prints "05",
                ' "03" and 2014.
                DocumentoPDF.ShowTextAt(342, 148, Format(CDate(Dato(8)).Day, "00"))        '1028
                DocumentoPDF.ShowTextAt(366, 148, Format(CDate(Dato(8)).Month, "00"))      '1029
                DocumentoPDF.ShowTextAt(380, 148, CDate(Dato(8)).Year)                     '10210
            End If
        End If

        ' The second date follows the same rules as the first and prints on the same row, further
        ' right.
        If Prova Then Dato(9) = Now
        If Len(Dato(9)) > 0 Then
            If IsDate(Dato(9)) Then
                DocumentoPDF.ShowTextAt(428, 148, Format(CDate(Dato(9)).Day, "00"))        '1030
                DocumentoPDF.ShowTextAt(450, 148, Format(CDate(Dato(9)).Month, "00"))      '1031
                DocumentoPDF.ShowTextAt(476, 148, CDate(Dato(9)).Year)                     '1032
            End If
        End If

        ' The flag goes through DaBooleanAX unchanged. Unlike 1302, 1503 and 1512, an empty value
        ' is not replaced with "0" here.
        DocumentoPDF.ShowTextAt(514, 148, DaBooleanAX(Dato(10)))                     '1033

        If Dato(11) = "0" Then Dato(11) = ""
        DocumentoPDF.ShowTextAt(542, 148, Dato(11))                                   '1034

        ' IRPEF

        DocumentoPDF.ShowTextAt(132, 184, FormattaADestra(Dato(21), 13, 2))          '1041
        DocumentoPDF.ShowTextAt(220, 184, FormattaADestra(Dato(22), 13, 2))          '1042
        DocumentoPDF.ShowTextAt(310, 184, FormattaADestra(Dato(23), 13, 2))          '1043
        DocumentoPDF.ShowTextAt(396, 184, FormattaADestra(Dato(24), 13, 2))          '1044

        ' This row has five amounts and no field codes. It is the only row in this block that
        ' reaches x 485.
        DocumentoPDF.ShowTextAt(132, 220, FormattaADestra(Dato(25), 13, 2))
        DocumentoPDF.ShowTextAt(220, 220, FormattaADestra(Dato(26), 13, 2))
        DocumentoPDF.ShowTextAt(310, 220, FormattaADestra(Dato(27), 13, 2))
        DocumentoPDF.ShowTextAt(396, 220, FormattaADestra(Dato(28), 13, 2))
        DocumentoPDF.ShowTextAt(485, 220, FormattaADestra(Dato(29), 13, 2))


        ' END OF RIGA 1 E INIZIO RIGA 2


        ' IMPONIBILI

        ' 1036 Ritenute detraibili (NO DATO)

        DocumentoPDF.ShowTextAt(132, 256, FormattaADestra(Dato(30), 13, 2))          '1037
        DocumentoPDF.ShowTextAt(220, 256, FormattaADestra(Dato(31), 13, 2))          '1038

        '1035 Detrazione totale moglie coniuge (NO DATO)

        DocumentoPDF.ShowTextAt(310, 256, FormattaADestra(Dato(32), 13, 2))          '1039

        ' 17 DIC 2013

        DocumentoPDF.ShowTextAt(132, 292, FormattaADestra(Dato(33), 13, 2))          '1046
        DocumentoPDF.ShowTextAt(220, 292, FormattaADestra(Dato(34), 13, 2))          '1047
        DocumentoPDF.ShowTextAt(310, 292, FormattaADestra(Dato(35), 13, 2))          '1048 Detrazione coniuge Base di Calcolo
        DocumentoPDF.ShowTextAt(396, 292, FormattaADestra(Dato(36), 13, 2))          '1049 Detrazione coniuge Detrazione
        'END 17 DIC 2013

        ' END OF RIGA 2


        If Prova Then Dato(51) = "1"
        ' The link number is printed raw, with no formatting and no blanking of zero.
        DocumentoPDF.ShowTextAt(132, 319, Dato(51))                                  '1301 NUMERO DI COLLEGAMENTO

        If Prova Then Dato(52) = "1"
        ' An empty value becomes "0" before DaBooleanAX, so the helper never receives an empty
        ' string for this field.
        If Len(Dato(52)) = 0 Then Dato(52) = "0"
        DocumentoPDF.ShowTextAt(175, 319, DaBooleanAX(Dato(52)))                     '1302 COEFFICIENTE DI CONGUAGLIO
        ' These three flags sit at y 315, four units above the neighbouring fields on y 319.
        DocumentoPDF.ShowTextAt(218, 315, DaBooleanAX(Dato(53)))                     '1303 SCADENZA DATA MODELLO 821 ORIGINARIO
        DocumentoPDF.ShowTextAt(258, 315, DaBooleanAX(Dato(54)))                     '1304 SCADENZA DATA MODELLO 821 RETTIFICATO
        If Prova Then Dato(55) = "1"
        DocumentoPDF.ShowTextAt(305, 315, DaBooleanAX(Dato(55)))                     '1305 PRIMA APPLICAZIONE NORMATIVA

        DocumentoPDF.ShowTextAt(132, 351, FormattaADestra(Dato(61), 13, 2))          '1311
        DocumentoPDF.ShowTextAt(220, 351, FormattaADestra(Dato(62), 13, 2))          '1312
        DocumentoPDF.ShowTextAt(310, 351, FormattaADestra(Dato(63), 13, 2))          '1313
        DocumentoPDF.ShowTextAt(406, 351, FormattaADestra(Dato(64), 18, 2))          '1314 IMPORTO TASSAZIONE 

        DocumentoPDF.ShowTextAt(132, 387, FormattaADestra(Dato(71), 13, 2))          '1321
        DocumentoPDF.ShowTextAt(220, 387, FormattaADestra(Dato(72), 13, 2))          '1322
        DocumentoPDF.ShowTextAt(310, 387, FormattaADestra(Dato(73), 13, 2))          '1323

        DocumentoPDF.ShowTextAt(396, 387, FormattaADestra(Dato(74), 18, 2))          '1324 IMPORTO IMPOSTA SOSTITUTIVA

        If Dato(75) = "0" Then Dato(75) = ""
        ' Like the other "0" checks, this blanks only the exact string "0".
        DocumentoPDF.ShowTextAt(515, 387, Dato(75))                                  '1325 AL


        DocumentoPDF.ShowTextAt(132, 423, FormattaADestra(Dato(81), 13, 2))          '1331
        DocumentoPDF.ShowTextAt(220, 423, FormattaADestra(Dato(82), 13, 2))          '1332
        DocumentoPDF.ShowTextAt(310, 423, FormattaADestra(Dato(83), 13, 2))          '1333

        DocumentoPDF.ShowTextAt(396, 423, FormattaADestra(Dato(84), 18, 2))          '1334 IMPORTO IMPOSTA SOSTITUTIVA

        ' Unlike 1325 above, this value is printed exactly as received, with no "0" check.
        DocumentoPDF.ShowTextAt(515, 423, Dato(85))                                  '1335 AL

        DocumentoPDF.ShowTextAt(132, 459, FormattaADestra(Dato(91), 13, 2))          '1341
        DocumentoPDF.ShowTextAt(220, 459, FormattaADestra(Dato(92), 13, 2))          '1342
        DocumentoPDF.ShowTextAt(310, 459, FormattaADestra(Dato(93), 13, 2))          '1343

        DocumentoPDF.ShowTextAt(396, 459, FormattaADestra(Dato(94), 18, 2))          '1344 IMPORTO IMPOSTA SOSTITUTIVA

        DocumentoPDF.ShowTextAt(132, 496, FormattaADestra(Dato(101), 13, 2))         '1351
        DocumentoPDF.ShowTextAt(220, 496, FormattaADestra(Dato(102), 13, 2))         '1352

        DocumentoPDF.ShowTextAt(370, 496, FormattaADestra(Dato(111), 13, 2))         '1361
        DocumentoPDF.ShowTextAt(475, 496, FormattaADestra(Dato(112), 13, 2))         '1362

        ' Fields 1501 to 1516 use the narrower width 11, spread across six x positions on y 532
        ' and y 567.
        DocumentoPDF.ShowTextAt(132, 532, FormattaADestra(Dato(121), 11, 2))         '1501

        DocumentoPDF.ShowTextAt(214, 532, FormattaADestra(Dato(122), 11, 2))         '1502

        If Prova Then Dato(123) = "1"
        ' As with 1302, Prova forces "1" and an empty value becomes "0" before the flag is
        ' converted.
        If Len(Dato(123)) = 0 Then Dato(123) = "0"
        DocumentoPDF.ShowTextAt(300, 532, DaBooleanAX(Dato(123)))                    '1503

        DocumentoPDF.ShowTextAt(338, 532, FormattaADestra(Dato(124), 11, 2))         '1504
        ' Field 1505 is the only value on this row printed without FormattaADestra.
        DocumentoPDF.ShowTextAt(424, 532, Dato(125))                                 '1505

        DocumentoPDF.ShowTextAt(494, 532, FormattaADestra(Dato(126), 11, 2))         '1506

        DocumentoPDF.ShowTextAt(132, 567, FormattaADestra(Dato(127), 11, 2))         '1511

        If Prova Then Dato(128) = "1"
        If Len(Dato(128)) = 0 Then Dato(128) = "0"
        DocumentoPDF.ShowTextAt(237, 567, DaBooleanAX(Dato(128)))                    '1512


        DocumentoPDF.ShowTextAt(288, 567, FormattaADestra(Dato(131), 11, 2))         '1514

        DocumentoPDF.ShowTextAt(393, 567, FormattaADestra(Dato(132), 11, 2))         '1515


        DocumentoPDF.ShowTextAt(494, 567, FormattaADestra(Dato(133), 11, 2))         '1516

        DocumentoPDF.ShowTextAt(132, 604, FormattaADestra(Dato(141), 13, 2))         '1551

        DocumentoPDF.ShowTextAt(220, 604, FormattaADestra(Dato(142), 13, 2))         '1552

        DocumentoPDF.ShowTextAt(315, 604, FormattaADestra(Dato(143), 13, 2))         '1553

        DocumentoPDF.ShowTextAt(132, 639, FormattaADestra(Dato(151), 13, 2))         '1561

        DocumentoPDF.ShowTextAt(220, 639, FormattaADestra(Dato(152), 13, 2))         '1562

        DocumentoPDF.ShowTextAt(315, 639, FormattaADestra(Dato(153), 13, 2))         '1563


        DocumentoPDF.ShowTextAt(132, 663, FormattaADestra(Dato(161), 13, 2))         '1641

        DocumentoPDF.ShowTextAt(220, 663, FormattaADestra(Dato(162), 13, 2))         '1642

        DocumentoPDF.ShowTextAt(315, 663, FormattaADestra(Dato(163), 13, 2))         '1643

        DocumentoPDF.ShowTextAt(400, 663, FormattaADestra(Dato(164), 13, 2))         '1644

        DocumentoPDF.ShowTextAt(476, 663, FormattaADestra(Dato(165), 13, 2))         '1645


        ' Field 1646 sits alone on a final row at y 687, below the other five 164x fields.
        DocumentoPDF.ShowTextAt(132, 687, FormattaADestra(Dato(166), 13, 2))         '1646

        ' SalvaFile receives the filled document as the last step, so every field must be placed
        ' before this call.
        SalvaFile(DocumentoPDF)

    End Sub


End Class
