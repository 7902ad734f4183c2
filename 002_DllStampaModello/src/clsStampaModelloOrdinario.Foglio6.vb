' Fills in page 6 of the return form by opening a PDF template from PathModelli, writing values at
' fixed page coordinates, and passing the document to SalvaFile. The tax code and module number go
' in the header first. After that, entries of Dato from index 431 to 566, with gaps, are placed
' row by row in an 8-point font. Some entries are rewritten in place before printing: a literal
' "0" becomes blank and an empty flag becomes "0". The caller's array keeps those changes. When
' Prova is set, several fields are first overwritten with fixed sample values, so a test print
' shows every box.
Partial Public Class clsStampaModelloOrdinario

    ''' <summary>
    ''' Dato is read by absolute index up to 566, so it needs at least 567 elements or an
    ''' IndexOutOfRangeException is raised partway through drawing.
    ''' </summary>
    Public Sub CreaFoglio6(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)

        Dim X As New PDFCreatorPilotLib.PDFDocument4
        Dim IdxFont As Integer
        Dim FontSize As Short
        Dim M1 As String = ""
        Dim M2 As String = ""

        X.SetLicenseData("ZallaFen", "LICENSE-KEY-PLACEHOLDER")
        ' The template has to be opened before the font is added and any text is placed, because
        ' every later call draws onto this opened page.
        X.Open(PathModelli & "\6.pdf", "")

        ' The font is registered once and selected at size 8, and no later call changes it, so
        ' every field on the page uses that one size.
        IdxFont = X.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        X.UseFont(IdxFont, 8)

        X.ShowTextAt(128, 27, CF)

        ' A two-character module fills both boxes. A single character goes only into the right box
        ' at x 560, so "7" lines up under the units digit, while "12" puts 1 at 544 and 2 at 560.
        ' An empty or longer value prints nothing.
        If Len(MODULO) = 2 Then
            M1 = Mid(MODULO, 1, 1)
            M2 = Mid(MODULO, 2, 1)
            X.ShowTextAt(544, 27, M1)
            X.ShowTextAt(560, 27, M2)
        ElseIf Len(MODULO) = 1 Then
            M1 = Mid(MODULO, 1, 1)
            X.ShowTextAt(560, 27, M1)
        End If

        X.ShowTextAt(137, 75, FormattaADestra(Dato(431), 11, 2))
        ' Only the exact string "0" is blanked so the box stays empty. Values such as "00" or
        ' "0.0" still print as given.
        If Dato(432) = "0" Then Dato(432) = ""
        X.ShowTextAt(238, 75, Dato(432))

        X.ShowTextAt(274, 75, FormattaADestra(Dato(433), 11, 2))
        If Dato(434) = "0" Then Dato(434) = ""
        X.ShowTextAt(353, 75, Dato(434))

        X.ShowTextAt(392, 75, FormattaADestra(Dato(435), 11, 2))
        If Dato(436) = "0" Then Dato(436) = ""
        X.ShowTextAt(468, 75, Dato(436))

        X.ShowTextAt(503, 75, FormattaADestra(Dato(437), 11, 2))

        X.ShowTextAt(137, 111, FormattaADestra(Dato(438), 11, 2))
        X.ShowTextAt(239, 111, FormattaADestra(Dato(439), 11, 2))
        X.ShowTextAt(337, 111, FormattaADestra(Dato(440), 13, 2))
        X.ShowTextAt(438, 111, FormattaADestra(Dato(441), 13, 2))

        X.ShowTextAt(137, 147, FormattaADestra(Dato(442), 11, 2))
        X.ShowTextAt(240, 147, Dato(443))
        ' The sample value is forced before the empty check below, so in test mode the check never
        ' applies to this field.
        If Prova Then Dato(444) = "1"

        ' An empty flag becomes "0" before DaBooleanAX, which therefore never receives an empty
        ' string here.
        If Len(Dato(444)) = 0 Then Dato(444) = "0"
        X.ShowTextAt(340, 147, DaBooleanAX(Dato(444)))

        X.ShowTextAt(125, 184, FormattaADestra(Dato(455), 11, 2))
        X.ShowTextAt(190, 184, FormattaADestra(Dato(456), 11, 2))
        X.ShowTextAt(255, 184, FormattaADestra(Dato(457), 11, 2))
        X.ShowTextAt(334, 184, FormattaADestra(Dato(458), 11, 2))
        X.ShowTextAt(413, 184, FormattaADestra(Dato(459), 11, 2))
        X.ShowTextAt(492, 184, FormattaADestra(Dato(460), 11, 2))

        X.ShowTextAt(125, 220, FormattaADestra(Dato(461), 11, 2))
        X.ShowTextAt(211, 220, Dato(462))
        X.ShowTextAt(290, 220, FormattaADestra(Dato(463), 11, 2))
        X.ShowTextAt(369, 220, FormattaADestra(Dato(464), 11, 2))
        X.ShowTextAt(449, 220, Dato(465))

        If Dato(466) = "0" Then Dato(466) = ""
        X.ShowTextAt(125, 256, Dato(466))
        X.ShowTextAt(151, 256, FormattaADestra(Dato(467), 4, 2))
        If Dato(468) = "0" Then Dato(468) = ""
        X.ShowTextAt(206, 256, Dato(468))
        X.ShowTextAt(232, 256, FormattaADestra(Dato(469), 4, 2))
        X.ShowTextAt(299, 256, Dato(470))
        X.ShowTextAt(342, 256, FormattaADestra(Dato(471), 9, 2))
        X.ShowTextAt(414, 256, FormattaADestra(Dato(472), 11, 2))

        X.ShowTextAt(137, 304, FormattaADestra(Dato(473), 11, 2))
        X.ShowTextAt(230, 304, FormattaADestra(Dato(474), 11, 2))
        X.ShowTextAt(300, 304, FormattaADestra(Dato(475), 11, 2))
        ' In test mode both the flag and the text beside it are forced to "1".
        If Prova Then Dato(476) = "1"
        If Prova Then Dato(477) = "1"
        If Len(Dato(476)) = 0 Then Dato(476) = "0"
        X.ShowTextAt(396, 304, DaBooleanAX(Dato(476)))
        X.ShowTextAt(424, 304, Dato(477))
        X.ShowTextAt(456, 304, FormattaADestra(Dato(478), 10, 2))
        X.ShowTextAt(509, 304, FormattaADestra(Dato(479), 10, 2))

        X.ShowTextAt(137, 341, FormattaADestra(Dato(481), 13, 2))
        X.ShowTextAt(253, 341, FormattaADestra(Dato(482), 13, 2))
        X.ShowTextAt(375, 341, FormattaADestra(Dato(483), 13, 2))
        If Dato(484) = "0" Then Dato(484) = ""
        X.ShowTextAt(136, 365, Dato(484))
        X.ShowTextAt(176, 365, FormattaADestra(Dato(485), 11, 2))
        X.ShowTextAt(270, 365, Dato(486))
        X.ShowTextAt(307, 365, FormattaADestra(Dato(487), 11, 2))
        X.ShowTextAt(398, 365, FormattaADestra(Dato(488), 11, 2))
        ' Dato(489) holds two parts split at its first hyphen. For example, "12-AB" prints "12" at
        ' x 498 and "AB" at x 521, with spaces trimmed from the right part. A lone "-" or text
        ' with no hyphen prints nothing.
        If Prova Then Dato(489) = "XX-XX"
        If Dato(489) <> "-" Then
            ' FontSize is reused here to hold the hyphen position returned by InStr, and 0 means
            ' no hyphen was found.
            FontSize = InStr(1, Dato(489), "-")
            If FontSize > 0 Then
                ' If the left part is "0", the whole entry is cleared, so both Mid calls below
                ' return empty and "0-5" prints neither box.
                If Mid(Dato(489), 1, FontSize - 1) = "0" Then Dato(489) = ""
                X.ShowTextAt(498, 365, Mid(Dato(489), 1, FontSize - 1))
                X.ShowTextAt(521, 365, Trim(Mid(Dato(489), FontSize + 1, 255)))
            End If
        End If

        ' The value is blanked before formatting, so FormattaADestra receives an empty string
        ' rather than "0".
        If Dato(490) = "0" Then Dato(490) = ""
        X.ShowTextAt(129, 402, FormattaADestra(Dato(490), 5, 2))
        X.ShowTextAt(165, 402, FormattaADestra(Dato(491), 11, 2))
        X.ShowTextAt(240, 402, Dato(492))

        ' In test mode the current date and time are stored into a String field, so the text is
        ' converted using the current culture and later read back by IsDate.
        If Prova Then Dato(493) = Now
        ' A date prints only when the text is non-empty and IsDate accepts it under the current
        ' culture. Day and month are padded to two digits, for example day 5 becomes "05", and the
        ' year prints in full.
        If Len(Dato(493)) > 0 Then
            If IsDate(Dato(493)) Then
                X.ShowTextAt(281, 402, Format(CDate(Dato(493)).Day, "00"))
                X.ShowTextAt(301, 402, Format(CDate(Dato(493)).Month, "00"))
                X.ShowTextAt(319, 402, CDate(Dato(493)).Year)
            End If
        End If
        ' The second date follows the same rules as the first, but its boxes sit further right at
        ' x 355, 375 and 391.
        If Prova Then Dato(494) = Now
        If Len(Dato(494)) > 0 Then
            If IsDate(Dato(494)) Then
                X.ShowTextAt(355, 402, Format(CDate(Dato(494)).Day, "00"))
                X.ShowTextAt(375, 402, Format(CDate(Dato(494)).Month, "00"))
                X.ShowTextAt(391, 402, CDate(Dato(494)).Year)
            End If
        End If

        X.ShowTextAt(429, 402, Dato(495))

        X.ShowTextAt(137, 437, FormattaADestra(Dato(496), 13, 2))
        X.ShowTextAt(250, 437, FormattaADestra(Dato(497), 13, 2))
        X.ShowTextAt(369, 437, FormattaADestra(Dato(498), 13, 2))
        X.ShowTextAt(475, 437, FormattaADestra(Dato(499), 13, 2))

        X.ShowTextAt(137, 460, FormattaADestra(Dato(500), 13, 2))
        X.ShowTextAt(250, 460, FormattaADestra(Dato(501), 13, 2))

        X.ShowTextAt(126, 508, FormattaADestra(Dato(511), 13, 2))
        X.ShowTextAt(239, 508, FormattaADestra(Dato(512), 13, 2))
        X.ShowTextAt(356, 508, FormattaADestra(Dato(513), 13, 2))
        X.ShowTextAt(470, 508, FormattaADestra(Dato(514), 13, 2))

        X.ShowTextAt(126, 530, Dato(515))
        X.ShowTextAt(239, 530, FormattaADestra(Dato(516), 13, 2))
        X.ShowTextAt(356, 530, FormattaADestra(Dato(517), 13, 2))
        X.ShowTextAt(470, 530, FormattaADestra(Dato(518), 13, 2))

        X.ShowTextAt(126, 556, FormattaADestra(Dato(519), 13, 2))
        X.ShowTextAt(239, 556, FormattaADestra(Dato(520), 13, 2))
        X.ShowTextAt(356, 556, Dato(521))
        X.ShowTextAt(470, 556, Dato(522))

        X.ShowTextAt(125, 604, FormattaADestra(Dato(531), 11, 2))
        X.ShowTextAt(190, 604, FormattaADestra(Dato(532), 11, 2))
        X.ShowTextAt(312, 604, FormattaADestra(Dato(533), 11, 2))
        X.ShowTextAt(398, 604, FormattaADestra(Dato(534), 11, 2))
        X.ShowTextAt(488, 604, FormattaADestra(Dato(535), 11, 2))

        X.ShowTextAt(125, 628, Dato(536))
        ' As with the earlier flags, an empty value is turned into "0" before DaBooleanAX is
        ' called.
        If Len(Dato(537)) = 0 Then Dato(537) = "0"
        X.ShowTextAt(360, 628, DaBooleanAX(Dato(537)))
        X.ShowTextAt(398, 628, FormattaADestra(Dato(538), 11, 2))
        X.ShowTextAt(484, 628, FormattaADestra(Dato(539), 11, 2))

        X.ShowTextAt(125, 652, FormattaADestra(Dato(540), 11, 2))
        X.ShowTextAt(190, 652, FormattaADestra(Dato(541), 11, 2))
        X.ShowTextAt(312, 652, FormattaADestra(Dato(542), 11, 2))
        X.ShowTextAt(398, 652, FormattaADestra(Dato(543), 11, 2))
        X.ShowTextAt(125, 676, FormattaADestra(Dato(544), 11, 2))
        X.ShowTextAt(190, 676, FormattaADestra(Dato(545), 11, 2))
        X.ShowTextAt(312, 676, FormattaADestra(Dato(546), 11, 2))

        X.ShowTextAt(125, 702, FormattaADestra(Dato(547), 11, 2))
        X.ShowTextAt(190, 702, FormattaADestra(Dato(548), 11, 2))
        X.ShowTextAt(312, 702, FormattaADestra(Dato(549), 11, 2))
        X.ShowTextAt(398, 702, FormattaADestra(Dato(550), 11, 2))
        X.ShowTextAt(125, 738, Dato(551))
        X.ShowTextAt(162, 738, Dato(552))
        X.ShowTextAt(241, 738, Dato(553))

        X.ShowTextAt(270, 738, Dato(554))

        X.ShowTextAt(125, 772, FormattaADestra(Dato(561), 11, 2))
        X.ShowTextAt(223, 772, FormattaADestra(Dato(562), 11, 2))
        X.ShowTextAt(355, 772, FormattaADestra(Dato(563), 11, 2))
        X.ShowTextAt(484, 772, FormattaADestra(Dato(564), 11, 2))

        X.ShowTextAt(125, 796, FormattaADestra(Dato(565), 11, 2))
        X.ShowTextAt(223, 796, FormattaADestra(Dato(566), 11, 2))

        ' Everything is drawn before this point, and what happens to the finished document next is
        ' up to SalvaFile.
        SalvaFile(X)

    End Sub

End Class
