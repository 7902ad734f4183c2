' Fills page five of a printed form by opening a PDF template and writing values from a string
' array at fixed page coordinates, using a single 8-point monospaced font. The caller passes the
' array `Dato`, a form number `MODULO` and a tax code `CF`, which are printed on the header row.
' Each block of calls then reads a fixed range of `Dato` indexes and places them on one row of the
' template. Amounts go through `FormattaADestra`, while codes and flags are printed as they are.
' The finished document is handed to `SalvaFile`, which must run last, after all text has been
' placed.
Partial Public Class clsStampaModelloOrdinario

    ''' <summary>
    ''' `Dato` is read directly at indexes from 261 up to 427, with gaps between groups, so it needs
    ''' at least 428 elements or an `IndexOutOfRangeException` stops the page before it is saved.
    ''' Each run of indexes matches one printed row of the template.
    ''' </summary>
    Sub CreaFoglio5(ByVal Dato() As String, PROGRESSIVO As String, MODULO As String, CF As String)

        ' A fresh document object is created on every call, so each call opens, fills and saves
        ' its own copy of the template.
        Dim Doc As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class
        Dim font0 As Integer
        Dim MODULO1 As String = ""
        Dim MODULO2 As String = ""

        ' The license has to be set before `Open`, because all later calls use this same document
        ' object.
        Doc.SetLicenseData("Studio Esempio", "YOUR-LICENSE-KEY")
        ' Apro da template
        Doc.Open(PathModelli & "\5.pdf", "")
        ' The handle returned here is the one passed to `UseFont`, so every text item on the page
        ' uses this one font.
        font0 = Doc.AddFont("Lucida Console", False, False, False, False)

        ' Carattere di selezione lungo 8 
        Doc.UseFont(font0, 8)

        ' Codice Fiscale
        Doc.ShowTextAt(128, 27, CF)
        ' The form number fills two boxes: "12" puts "1" at x 544 and "2" at x 560, while "7" goes
        ' only into the right box at 560. Any other length, including empty, leaves both boxes
        ' blank.
        If Len(MODULO) = 2 Then
            MODULO1 = Mid(MODULO, 1, 1)
            MODULO2 = Mid(MODULO, 2, 1)
            Doc.ShowTextAt(544, 27, MODULO1)
            Doc.ShowTextAt(560, 27, MODULO2)
        Else
            If Len(MODULO) = 1 Then
                MODULO1 = Mid(MODULO, 1, 1)
                Doc.ShowTextAt(560, 27, MODULO1)
            End If
        End If

        '  Terreni Redditi Dominicale
        Doc.ShowTextAt(134, 76, FormattaADestra(Dato(261), 11, 2))
        Doc.ShowTextAt(224, 76, FormattaADestra(Dato(262), 11, 2))
        Doc.ShowTextAt(314, 76, FormattaADestra(Dato(263), 13, 2))
        Doc.ShowTextAt(417, 76, FormattaADestra(Dato(264), 13, 2))

        '  Terreni Agrario
        Doc.ShowTextAt(134, 112, FormattaADestra(Dato(271), 11, 2))
        Doc.ShowTextAt(224, 112, FormattaADestra(Dato(272), 11, 2))
        Doc.ShowTextAt(314, 112, FormattaADestra(Dato(273), 13, 2))
        Doc.ShowTextAt(417, 112, FormattaADestra(Dato(274), 13, 2))
        ' A value of "0" is blanked so that the box prints empty rather than showing a zero. The
        ' array is shared with the caller, so this change stays in `Dato` after the call returns.
        If Dato(275) = "0" Then Dato(275) = ""
        Doc.ShowTextAt(518, 112, Dato(275))

        '  Fabbricati
        Doc.ShowTextAt(134, 149, FormattaADestra(Dato(281), 11, 2))
        Doc.ShowTextAt(224, 149, FormattaADestra(Dato(282), 11, 2))
        Doc.ShowTextAt(314, 149, FormattaADestra(Dato(283), 13, 2))
        Doc.ShowTextAt(417, 149, FormattaADestra(Dato(284), 13, 2))
        If Dato(285) = "0" Then Dato(285) = ""
        Doc.ShowTextAt(518, 149, Dato(285))

        '  Addizionale IRPEF
        Doc.ShowTextAt(134, 184, FormattaADestra(Dato(291), 11, 2))
        Doc.ShowTextAt(224, 184, FormattaADestra(Dato(292), 11, 2))
        Doc.ShowTextAt(314, 184, FormattaADestra(Dato(293), 11, 2))
        Doc.ShowTextAt(417, 184, FormattaADestra(Dato(294), 11, 2))

        '  Acconto IRPEF 
        Doc.ShowTextAt(134, 220, FormattaADestra(Dato(301), 13, 2))
        Doc.ShowTextAt(224, 220, FormattaADestra(Dato(302), 13, 2))
        Doc.ShowTextAt(370, 220, FormattaADestra(Dato(311), 13, 2))
        Doc.ShowTextAt(474, 220, FormattaADestra(Dato(312), 13, 2))

        'Detrazioni per lavoro e Detrazione per canoni di locazione
        Doc.ShowTextAt(134, 255, FormattaADestra(Dato(321), 11, 2))
        Doc.ShowTextAt(218, 255, FormattaADestra(Dato(322), 11, 2))
        ' When `Prova` is set, the flag is forced to "1" whatever the data holds. An empty value
        ' then becomes "0", so `DaBooleanAX` always receives a non-empty string.
        If Prova Then
            Dato(323) = "1"
        End If
        If Len(Dato(323)) = 0 Then Dato(323) = "0"
        Doc.ShowTextAt(300, 255, DaBooleanAX(Dato(323)))
        Doc.ShowTextAt(338, 255, FormattaADestra(Dato(324), 11, 2))
        Doc.ShowTextAt(424, 255, Dato(325))
        Doc.ShowTextAt(494, 255, FormattaADestra(Dato(326), 11, 2))


        ' Detrazioni per famiglie numerose e Detrazioni per carichi di famiglia
        Doc.ShowTextAt(134, 292, FormattaADestra(Dato(327), 11, 2))
        ' Same handling as the earlier flag: `Prova` forces "1", and an empty value becomes "0"
        ' before it is converted.
        If Prova Then
            Dato(328) = "1"
        End If
        If Len(Dato(328)) = 0 Then Dato(328) = "0"
        Doc.ShowTextAt(239, 292, DaBooleanAX(Dato(328)))
        Doc.ShowTextAt(288, 292, FormattaADestra(Dato(331), 11, 2))
        Doc.ShowTextAt(391, 292, FormattaADestra(Dato(332), 11, 2))
        Doc.ShowTextAt(497, 292, FormattaADestra(Dato(333), 11, 2))

        'Detrazione per canoni di affitto di terreni
        Doc.ShowTextAt(133, 316, Dato(341))
        Doc.ShowTextAt(168, 316, FormattaADestra(Dato(342), 13, 2))
        Doc.ShowTextAt(252, 316, Dato(343))
        Doc.ShowTextAt(287, 316, FormattaADestra(Dato(344), 13, 2))
        Doc.ShowTextAt(370, 316, Dato(345))
        Doc.ShowTextAt(407, 316, FormattaADestra(Dato(346), 13, 2))

        'Detrazione per canoni di affitto di terreni
        Doc.ShowTextAt(133, 340, Dato(347))
        Doc.ShowTextAt(168, 340, FormattaADestra(Dato(348), 13, 2))
        Doc.ShowTextAt(252, 340, Dato(349))
        Doc.ShowTextAt(287, 340, FormattaADestra(Dato(350), 13, 2))
        Doc.ShowTextAt(370, 340, Dato(351))
        Doc.ShowTextAt(407, 340, FormattaADestra(Dato(352), 13, 2))

        'Detrazioni per spese sanitarie e Detrazioni per interessi
        Doc.ShowTextAt(134, 364, FormattaADestra(Dato(361), 16, 2))
        Doc.ShowTextAt(248, 364, FormattaADestra(Dato(362), 16, 2))
        Doc.ShowTextAt(361, 364, FormattaADestra(Dato(363), 16, 2))
        Doc.ShowTextAt(474, 364, FormattaADestra(Dato(364), 16, 2))

        'Detrazioni per spese per istruzione e Detrazione per spese universitarie
        Doc.ShowTextAt(134, 388, FormattaADestra(Dato(365), 16, 2))
        Doc.ShowTextAt(248, 388, FormattaADestra(Dato(366), 16, 2))
        Doc.ShowTextAt(361, 388, FormattaADestra(Dato(367), 16, 2))
        Doc.ShowTextAt(474, 388, FormattaADestra(Dato(368), 16, 2))

        'Detrazioni per spese per attività sportive e Detrazioni oneri e spese per addetti all’assistenza personale
        Doc.ShowTextAt(134, 412, FormattaADestra(Dato(369), 16, 2))
        Doc.ShowTextAt(248, 412, FormattaADestra(Dato(370), 16, 2))
        Doc.ShowTextAt(361, 412, FormattaADestra(Dato(371), 16, 2))
        Doc.ShowTextAt(474, 412, FormattaADestra(Dato(372), 16, 2))

        'Detrazioni per canone di locazione per studenti universitari
        Doc.ShowTextAt(134, 436, FormattaADestra(Dato(373), 16, 2))
        Doc.ShowTextAt(248, 436, FormattaADestra(Dato(374), 16, 2))
        Doc.ShowTextAt(361, 436, Dato(375))
        Doc.ShowTextAt(474, 436, Dato(376))

        'Detrazione per erogazioni liberali in denaro e Detrazione contributi previdenziali e assistenziali
        Doc.ShowTextAt(134, 470, FormattaADestra(Dato(377), 16, 2))
        Doc.ShowTextAt(248, 470, FormattaADestra(Dato(378), 16, 2))
        Doc.ShowTextAt(361, 470, FormattaADestra(Dato(379), 16, 2))
        Doc.ShowTextAt(474, 470, FormattaADestra(Dato(380), 16, 2))


        ' riscossione contributi dovuti
        Doc.ShowTextAt(129, 509, Dato(391))
        Doc.ShowTextAt(173, 509, FormattaADestra(Dato(392), 12, 2))
        Doc.ShowTextAt(248, 509, FormattaADestra(Dato(393), 15, 2))
        Doc.ShowTextAt(353, 509, FormattaADestra(Dato(394), 11, 2))
        If Dato(395) = "0" Then Dato(395) = ""
        Doc.ShowTextAt(446, 509, Dato(395))
        Doc.ShowTextAt(483, 509, FormattaADestra(Dato(396), 11, 2))
        If Dato(397) = "0" Then Dato(397) = ""
        Doc.ShowTextAt(134, 532, Dato(397))
        Doc.ShowTextAt(218, 532, FormattaADestra(Dato(398), 11, 2))
        Doc.ShowTextAt(333, 532, Dato(399))

        ' Credito di imposta canone di locazione a favore di studenti universitari
        Doc.ShowTextAt(129, 568, Dato(411))
        Doc.ShowTextAt(173, 568, FormattaADestra(Dato(412), 11, 2))
        Doc.ShowTextAt(270, 568, FormattaADestra(Dato(413), 11, 2))
        ' data modello Locazione agevolata
        If Prova Then
            ' `Now` is implicitly converted to a string when it is stored in the array. The
            ' resulting value then passes the `IsDate` check below, so test output always shows a
            ' date.
            Dato(415) = Now
        End If
        ' The length check and `IsDate` skip empty or unparsable text, so `CDate` never throws
        ' here; in that case the date boxes stay blank. Day and month are padded with "00", so 7
        ' prints as "07", while the year is printed as a plain integer.
        If Len(Dato(415)) > 0 Then
            If IsDate(Dato(415)) Then
                Doc.ShowTextAt(481, 568, Format(CDate(Dato(415)).Day, "00"))
                Doc.ShowTextAt(512, 568, Format(CDate(Dato(415)).Month, "00"))
                Doc.ShowTextAt(536, 568, CDate(Dato(415)).Year)
            End If
        End If
        ' Imposta dovuta all'erario
        Doc.ShowTextAt(125, 615, FormattaADestra(Dato(416), 11, 2))
        Doc.ShowTextAt(228, 615, FormattaADestra(Dato(417), 11, 2))
        Doc.ShowTextAt(330, 615, FormattaADestra(Dato(418), 11, 2))
        Doc.ShowTextAt(433, 615, FormattaADestra(Dato(419), 11, 2))
        Doc.ShowTextAt(537, 615, Dato(420))
        ' ACCONTO
        Doc.ShowTextAt(125, 652, FormattaADestra(Dato(421), 11, 2))
        Doc.ShowTextAt(228, 652, FormattaADestra(Dato(422), 11, 2))
        Doc.ShowTextAt(330, 652, FormattaADestra(Dato(423), 11, 2))
        Doc.ShowTextAt(433, 652, Dato(424))
        ' firma
        Doc.ShowTextAt(130, 687, Dato(425))
        Doc.ShowTextAt(266, 687, Dato(426))
        Doc.ShowTextAt(404, 687, Dato(427))

        ' Stampo il modulo
        SalvaFile(Doc)

    End Sub


End Class
