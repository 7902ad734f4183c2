' Fills a PDF form template by opening 9.pdf under PathModelli, writing text at fixed page
' coordinates, and passing the filled document to SalvaFile. CreaFoglio9 reads Dato entries 801
' through 893 in order, row by row, and Riga holds the vertical position shared by every field on
' a row. Amounts go through FormattaADestra and yes/no flags go through DaBooleanAX. Dates are
' split into day, month and year boxes, and hyphen-joined pairs are split into two boxes. When
' Prova is set, many entries are overwritten with sample values before printing. Because the array
' reference is passed ByVal, any entry rewritten here remains changed in the caller's array.
Option Strict Off
Option Explicit On

Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloOrdinario

    ''' <summary>
    ''' Dato must have upper bound of at least 893, since that is the highest index read. A shorter
    ''' array throws IndexOutOfRangeException partway through, after some text has already been
    ''' written to the open document. CF and MODULO go into the header row, and every other value
    ''' comes from Dato.
    ''' </summary>
    Public Sub CreaFoglio9(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)

        ' One document object serves the whole page: it is licensed, opened on the template,
        ' written to, and then handed to SalvaFile at the end.
        Dim doc As PDFDocument4 = New PDFDocument4Class
        Dim fnt1 As Integer
        Dim Riga As Integer
        Dim intP As Short
        Dim xStr1 As String
        Dim xStr2 As String

        ' The licence data is set first, before any other call on the document.
        Call doc.SetLicenseData("<LICENSE_NAME>", "<LICENSE_KEY>")

        ' The template already carries the printed form, so each ShowTextAt below overlays text at
        ' absolute coordinates. To move a field, change its x value or the Riga of its row.
        doc.Open(PathModelli & "\9.pdf", "")

        ' A fixed-width face gives every character the same width, so strings of equal length span
        ' the same width inside their boxes.
        fnt1 = doc.AddFont("Lucida Console", False, False, False, False)
        Call doc.UseFont(fnt1, 8)

        doc.ShowTextAt(128, 27, CF)
        ' MODULO fills two one-character boxes that end at the right. For example, "12" puts 1 at
        ' x 544 and 2 at x 560, while "7" goes only into the right box at 560. Any other length,
        ' including empty, prints nothing.
        If Len(MODULO) = 2 Then
            xStr1 = Mid(MODULO, 1, 1)
            xStr2 = Mid(MODULO, 2, 1)
            doc.ShowTextAt(544, 27, xStr1)
            doc.ShowTextAt(560, 27, xStr2)
        ElseIf Len(MODULO) = 1 Then
            xStr1 = Mid(MODULO, 1, 1)
            doc.ShowTextAt(560, 27, xStr1)
        End If

        ' Each block sets Riga once as the y coordinate for the row and then writes its fields
        ' left to right by x.
        Riga = 87
        doc.ShowTextAt(137, Riga, FormattaADestra(Dato(801), 11, 2))
        doc.ShowTextAt(223, Riga, FormattaADestra(Dato(802), 11, 2))
        doc.ShowTextAt(309, Riga, FormattaADestra(Dato(803), 11, 2))
        doc.ShowTextAt(396, Riga, FormattaADestra(Dato(804), 11, 2))
        doc.ShowTextAt(482, Riga, FormattaADestra(Dato(805), 11, 2))

        Riga = 112
        doc.ShowTextAt(137, Riga, FormattaADestra(Dato(806), 11, 2))
        doc.ShowTextAt(223, Riga, FormattaADestra(Dato(807), 11, 2))
        ' This column passes 7, 3 to FormattaADestra instead of the 11, 2 used by its neighbours.
        doc.ShowTextAt(301, Riga, FormattaADestra(Dato(808), 7, 3))
        doc.ShowTextAt(396, Riga, FormattaADestra(Dato(809), 11, 2))
        doc.ShowTextAt(482, Riga, FormattaADestra(Dato(810), 11, 2))

        Riga = 136
        doc.ShowTextAt(137, Riga, FormattaADestra(Dato(811), 11, 2))
        doc.ShowTextAt(223, Riga, FormattaADestra(Dato(812), 11, 2))
        doc.ShowTextAt(309, Riga, FormattaADestra(Dato(813), 11, 2))

        Riga = 181
        ' In test mode the date is replaced by the current moment. Storing Now in a String slot
        ' relies on Option Strict Off to turn it into text, which IsDate can then read back.
        If Prova Then Dato(814) = Now
        If Len(Dato(814)) > 0 Then
            ' IsDate guards CDate, so a string that is not a date prints nothing instead of
            ' throwing. Both calls follow the current culture's date format. Day and month use the
            ' format 00, so 5 March prints 05 and 03, and the year is printed as a full number.
            If IsDate(Dato(814)) Then
                doc.ShowTextAt(135, Riga, Format(CDate(Dato(814)).Day, "00"))
                doc.ShowTextAt(157, Riga, Format(CDate(Dato(814)).Month, "00"))
                doc.ShowTextAt(176, Riga, CDate(Dato(814)).Year)
            End If
        End If
        If Prova Then Dato(815) = Now
        If Len(Dato(815)) > 0 Then
            If IsDate(Dato(815)) Then
                doc.ShowTextAt(218, Riga, Format(CDate(Dato(815)).Day, "00"))
                doc.ShowTextAt(241, Riga, Format(CDate(Dato(815)).Month, "00"))
                doc.ShowTextAt(263, Riga, CDate(Dato(815)).Year)
            End If
        End If

        doc.ShowTextAt(308, Riga, FormattaADestra(Dato(816), 11, 2))
        ' A bare "0" is blanked so the box stays empty. The cleared value is also written into the
        ' caller's array.
        If Dato(817) = "0" Then Dato(817) = ""
        doc.ShowTextAt(393, Riga, Dato(817))
        If Prova Then Dato(818) = "1"
        ' Prova forces the flag to "1", and an empty value becomes "0", so DaBooleanAX never
        ' receives an empty string.
        If Len(Dato(818)) = 0 Then Dato(818) = "0"
        doc.ShowTextAt(438, Riga, DaBooleanAX(Dato(818)))
        doc.ShowTextAt(469, Riga, Dato(819))

        Riga = 234
        ' Each pair is a string such as "12-3" that is split at the first hyphen. InStr gives intP
        ' 3, so the left box gets "12", and since 3 < 4 the right box gets "3". Without a hyphen,
        ' intP is 0, the left box is skipped, and the whole string goes into the right box. A
        ' value of exactly "-" skips both boxes, and "5-" prints only the left part.
        If Prova Then Dato(820) = "XX-XX"
        If Dato(820) <> "-" Then
            intP = InStr(1, Dato(820), "-")
            If intP > 0 Then
                ' If the left part is "0", the whole string is cleared, so Mid prints an empty
                ' string. The length check that follows then compares intP with 0 and fails, which
                ' leaves the right box empty as well.
                If Mid(Dato(820), 1, intP - 1) = "0" Then Dato(820) = ""
                doc.ShowTextAt(131, Riga, Mid(Dato(820), 1, intP - 1))
            End If
            If intP < Len(Dato(820)) Then
                ' A right part of "0" clears the string in the same way, so an empty string is
                ' printed in the right box.
                If Trim(Mid(Dato(820), intP + 1, 255)) = "0" Then Dato(820) = ""
                doc.ShowTextAt(153, Riga, Trim(Mid(Dato(820), intP + 1, 255)))
            End If
        End If
        ' The same split is applied to the next two pairs on this row, each with its own pair of x
        ' positions.
        If Prova Then Dato(821) = "XX-XX"
        If Dato(821) <> "-" Then
            intP = InStr(1, Dato(821), "-")
            If intP > 0 Then
                If Mid(Dato(821), 1, intP - 1) = "0" Then Dato(821) = ""
                doc.ShowTextAt(176, Riga, Mid(Dato(821), 1, intP - 1))
            End If
            If intP < Len(Dato(821)) Then
                If Trim(Mid(Dato(821), intP + 1, 255)) = "0" Then Dato(821) = ""
                doc.ShowTextAt(204, Riga, Trim(Mid(Dato(821), intP + 1, 255)))
            End If
        End If
        If Prova Then Dato(822) = "XX-XX"
        If Dato(822) <> "-" Then
            intP = InStr(1, Dato(822), "-")
            If intP > 0 Then
                If Mid(Dato(822), 1, intP - 1) = "0" Then Dato(822) = ""
                doc.ShowTextAt(227, Riga, Mid(Dato(822), 1, intP - 1))
            End If
            If intP < Len(Dato(822)) Then
                If Trim(Mid(Dato(822), intP + 1, 255)) = "0" Then Dato(822) = ""
                doc.ShowTextAt(254, Riga, Trim(Mid(Dato(822), intP + 1, 255)))
            End If
        End If
        ' Dato(823) goes through FormattaADestra with 4, 3, unlike the 11, 2 amounts on this row.
        doc.ShowTextAt(274, Riga, FormattaADestra(Dato(823), 4, 3))
        doc.ShowTextAt(332, Riga, FormattaADestra(Dato(824), 11, 2))
        doc.ShowTextAt(418, Riga, Dato(825))
        If Dato(826) = "0" Then Dato(826) = ""
        doc.ShowTextAt(439, Riga, Dato(826))
        If Dato(827) = "0" Then Dato(827) = ""
        doc.ShowTextAt(458, Riga, Dato(827))
        doc.ShowTextAt(488, Riga, FormattaADestra(Dato(828), 11, 2))

        Riga = 283
        doc.ShowTextAt(135, Riga, Dato(829))
        doc.ShowTextAt(170, Riga, FormattaADestra(Dato(830), 11, 2))
        doc.ShowTextAt(264, Riga, Dato(831))
        doc.ShowTextAt(294, Riga, FormattaADestra(Dato(832), 11, 2))
        doc.ShowTextAt(387, Riga, Dato(833))
        doc.ShowTextAt(431, Riga, Dato(834))

        Riga = 341
        ' Row 341 repeats the three-pair pattern of row 234, with the pair boxes shifted to
        ' different x positions.
        If Prova Then Dato(835) = "XX-XX"
        If Dato(835) <> "-" Then
            intP = InStr(1, Dato(835), "-")
            If intP > 0 Then
                If Mid(Dato(835), 1, intP - 1) = "0" Then Dato(835) = ""
                doc.ShowTextAt(135, Riga, Mid(Dato(835), 1, intP - 1))
            End If
            If intP < Len(Dato(835)) Then
                If Trim(Mid(Dato(835), intP + 1, 255)) = "0" Then Dato(835) = ""
                doc.ShowTextAt(157, Riga, Trim(Mid(Dato(835), intP + 1, 255)))
            End If
        End If
        If Prova Then Dato(836) = "XX-XX"
        If Dato(836) <> "-" Then
            intP = InStr(1, Dato(836), "-")
            If intP > 0 Then
                If Mid(Dato(836), 1, intP - 1) = "0" Then Dato(836) = ""
                doc.ShowTextAt(176, Riga, Mid(Dato(836), 1, intP - 1))
            End If
            If intP < Len(Dato(836)) Then
                If Trim(Mid(Dato(836), intP + 1, 255)) = "0" Then Dato(836) = ""
                doc.ShowTextAt(212, Riga, Trim(Mid(Dato(836), intP + 1, 255)))
            End If
        End If
        If Prova Then Dato(837) = "XX-XX"
        If Dato(837) <> "-" Then
            intP = InStr(1, Dato(837), "-")
            If intP > 0 Then
                If Mid(Dato(837), 1, intP - 1) = "0" Then Dato(837) = ""
                doc.ShowTextAt(238, Riga, Mid(Dato(837), 1, intP - 1))
            End If
            If intP < Len(Dato(837)) Then
                If Trim(Mid(Dato(837), intP + 1, 255)) = "0" Then Dato(837) = ""
                doc.ShowTextAt(261, Riga, Trim(Mid(Dato(837), intP + 1, 255)))
            End If
        End If
        doc.ShowTextAt(281, Riga, FormattaADestra(Dato(838), 4, 3))
        doc.ShowTextAt(336, Riga, FormattaADestra(Dato(839), 11, 2))
        doc.ShowTextAt(423, Riga, FormattaADestra(Dato(840), 11, 2))
        doc.ShowTextAt(500, Riga, Dato(841))
        If Dato(842) = "0" Then Dato(842) = ""
        doc.ShowTextAt(523, Riga, Dato(842))
        If Dato(843) = "0" Then Dato(843) = ""
        doc.ShowTextAt(543, Riga, Dato(843))

        Riga = 378
        ' This row passes 13, 2, which is wider than the 11, 2 used for most amount fields.
        doc.ShowTextAt(135, Riga, FormattaADestra(Dato(844), 13, 2))
        doc.ShowTextAt(243, Riga, Dato(845))
        doc.ShowTextAt(286, Riga, FormattaADestra(Dato(846), 13, 2))
        ' The zero check runs before formatting, so FormattaADestra receives an empty string
        ' instead of "0".
        If Dato(847) = "0" Then Dato(847) = ""
        doc.ShowTextAt(379, Riga, FormattaADestra(Dato(847), 4, 3))
        doc.ShowTextAt(433, Riga, FormattaADestra(Dato(848), 13, 2))

        Riga = 427
        doc.ShowTextAt(135, Riga, FormattaADestra(Dato(849), 11, 2))
        doc.ShowTextAt(217, Riga, Dato(850))
        doc.ShowTextAt(251, Riga, FormattaADestra(Dato(851), 11, 2))
        doc.ShowTextAt(339, Riga, Dato(852))
        doc.ShowTextAt(384, Riga, Dato(853))

        Riga = 473
        ' Both flags follow the same rule as Dato(818): they are "1" in test mode and "0" when
        ' empty, which keeps DaBooleanAX off empty input.
        If Prova Then Dato(854) = "1"
        If Prova Then Dato(855) = "1"
        If Len(Dato(854)) = 0 Then Dato(854) = "0"
        If Len(Dato(855)) = 0 Then Dato(855) = "0"
        doc.ShowTextAt(134, Riga, DaBooleanAX(Dato(854)))
        doc.ShowTextAt(186, Riga, DaBooleanAX(Dato(855)))
        doc.ShowTextAt(237, Riga, Dato(856))

        Riga = 509
        If Prova Then Dato(857) = "XX-XX"
        If Dato(857) <> "-" Then
            intP = InStr(1, Dato(857), "-")
            If intP > 0 Then
                If Mid(Dato(857), 1, intP - 1) = "0" Then Dato(857) = ""
                doc.ShowTextAt(135, Riga, Mid(Dato(857), 1, intP - 1))
            End If
            If intP < Len(Dato(857)) Then
                If Trim(Mid(Dato(857), intP + 1, 255)) = "0" Then Dato(857) = ""
                doc.ShowTextAt(157, Riga, Trim(Mid(Dato(857), intP + 1, 255)))
            End If
        End If
        If Prova Then Dato(858) = "XX-XX"
        If Dato(858) <> "-" Then
            intP = InStr(1, Dato(858), "-")
            If intP > 0 Then
                If Mid(Dato(858), 1, intP - 1) = "0" Then Dato(858) = ""
                doc.ShowTextAt(211, Riga, Mid(Dato(858), 1, intP - 1))
            End If
            If intP < Len(Dato(858)) Then
                If Trim(Mid(Dato(858), intP + 1, 255)) = "0" Then Dato(858) = ""
                doc.ShowTextAt(231, Riga, Trim(Mid(Dato(858), intP + 1, 255)))
            End If
        End If
        If Prova Then Dato(859) = "XX-XX"
        If Dato(859) <> "-" Then
            intP = InStr(1, Dato(859), "-")
            If intP > 0 Then
                If Mid(Dato(859), 1, intP - 1) = "0" Then Dato(859) = ""
                doc.ShowTextAt(291, Riga, Mid(Dato(859), 1, intP - 1))
            End If
            If intP < Len(Dato(859)) Then
                If Trim(Mid(Dato(859), intP + 1, 255)) = "0" Then Dato(859) = ""
                doc.ShowTextAt(310, Riga, Trim(Mid(Dato(859), intP + 1, 255)))
            End If
        End If
        ' As with Dato(847), a "0" is blanked before it reaches FormattaADestra with 4, 3.
        If Dato(860) = "0" Then Dato(860) = ""
        doc.ShowTextAt(334, Riga, FormattaADestra(Dato(860), 4, 3))
        doc.ShowTextAt(416, Riga, FormattaADestra(Dato(861), 11, 2))
        doc.ShowTextAt(496, Riga, FormattaADestra(Dato(862), 11, 2))

        Riga = 545
        doc.ShowTextAt(133, Riga, Dato(863))
        doc.ShowTextAt(154, Riga, Dato(864))
        doc.ShowTextAt(169, Riga, Dato(865))
        doc.ShowTextAt(215, Riga, FormattaADestra(Dato(866), 11, 2))
        doc.ShowTextAt(415, Riga, Dato(867))
        doc.ShowTextAt(476, Riga, FormattaADestra(Dato(868), 11, 2))


        Riga = 593
        doc.ShowTextAt(135, Riga, FormattaADestra(Dato(869), 11, 2))
        doc.ShowTextAt(224, Riga, Dato(870))
        doc.ShowTextAt(254, Riga, FormattaADestra(Dato(871), 11, 2))
        doc.ShowTextAt(342, Riga, Dato(872))
        doc.ShowTextAt(418, Riga, Dato(873))

        Riga = 651
        doc.ShowTextAt(132, Riga, Dato(874))
        ' Dato(874) stays raw at x 132, and the pair that follows uses the hyphen split at x 193
        ' and 217.
        If Prova Then Dato(875) = "XX-XX"
        If Dato(875) <> "-" Then
            intP = InStr(1, Dato(875), "-")
            If intP > 0 Then
                If Mid(Dato(875), 1, intP - 1) = "0" Then Dato(875) = ""
                doc.ShowTextAt(193, Riga, Mid(Dato(875), 1, intP - 1))
            End If
            If intP < Len(Dato(875)) Then
                If Trim(Mid(Dato(875), intP + 1, 255)) = "0" Then Dato(875) = ""
                doc.ShowTextAt(217, Riga, Trim(Mid(Dato(875), intP + 1, 255)))
            End If
        End If
        doc.ShowTextAt(296, Riga, FormattaADestra(Dato(876), 11, 2))
        doc.ShowTextAt(421, Riga, Dato(877))
        doc.ShowTextAt(482, Riga, FormattaADestra(Dato(878), 11, 2))

        Riga = 678
        doc.ShowTextAt(135, Riga, Dato(879))
        doc.ShowTextAt(203, Riga, Dato(880))
        If Dato(881) = "0" Then Dato(881) = ""
        doc.ShowTextAt(421, Riga, Dato(881))
        doc.ShowTextAt(482, Riga, FormattaADestra(Dato(882), 11, 2))

        Riga = 736
        ' This is the last pair on the page, split at x 133 and 155 under the same rules as the
        ' earlier pairs.
        If Prova Then Dato(883) = "XX-XX"
        If Dato(883) <> "-" Then
            intP = InStr(1, Dato(883), "-")
            If intP > 0 Then
                If Mid(Dato(883), 1, intP - 1) = "0" Then Dato(883) = ""
                doc.ShowTextAt(133, Riga, Mid(Dato(883), 1, intP - 1))
            End If
            If intP < Len(Dato(883)) Then
                If Trim(Mid(Dato(883), intP + 1, 255)) = "0" Then Dato(883) = ""
                doc.ShowTextAt(155, Riga, Trim(Mid(Dato(883), intP + 1, 255)))
            End If
        End If
        doc.ShowTextAt(170, Riga, FormattaADestra(Dato(884), 11, 2))
        doc.ShowTextAt(282, Riga, Dato(885))
        doc.ShowTextAt(312, Riga, FormattaADestra(Dato(886), 11, 2))
        doc.ShowTextAt(409, Riga, Dato(887))
        doc.ShowTextAt(453, Riga, FormattaADestra(Dato(888), 11, 2))
        If Prova Then Dato(889) = "1"
        ' This flag sits at the far right of row 736 and gets the same "1" or "0" defaults as the
        ' other flags.
        If Len(Dato(889)) = 0 Then Dato(889) = "0"
        doc.ShowTextAt(544, Riga, DaBooleanAX(Dato(889)))

        Riga = 783
        ' Dato(891) is blanked before the row is drawn. The order is free here because each call
        ' reads only its own entry.
        If Dato(891) = "0" Then Dato(891) = ""
        doc.ShowTextAt(135, Riga, FormattaADestra(Dato(890), 11, 2))
        doc.ShowTextAt(232, Riga, FormattaADestra(Dato(891), 7, 3))
        doc.ShowTextAt(389, Riga, FormattaADestra(Dato(892), 11, 2))
        doc.ShowTextAt(483, Riga, FormattaADestra(Dato(893), 11, 2))

        ' doc is not closed in this method before it is passed to SalvaFile, so the filled
        ' document is still open at that call.
        SalvaFile(doc)

    End Sub
End Class
