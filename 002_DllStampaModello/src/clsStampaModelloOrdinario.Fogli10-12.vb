Imports PDFCreatorPilotLib
Partial Public Class clsStampaModelloOrdinario
    ''' <summary>
    ''' Fills sheet 10 from template 10.pdf in PathModelli. Only Dato(894) to Dato(920) are read, so
    ''' the array must reach index 920. Dato(912), Dato(913) and Dato(917) to Dato(919) are not
    ''' printed on this page.
    ''' </summary>
    Public Sub CreaFoglio10(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim OBJ1 As New PDFCreatorPilotLib.PDFDocument4
        Dim Ris As Integer
        Dim PosSep As Short = 0
        Dim Mod1 As String = ""
        Dim Mod2 As String = ""
        Dim Riga As Integer = 0


        OBJ1.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")
        OBJ1.Open("" & PathModelli & "\" & "10.pdf", "")
        ' Lucida Console is monospaced, so padded strings from FormattaADestra keep their digits
        ' under the same boxes whatever the value.
        Ris = OBJ1.AddFont("Lucida Console")
        OBJ1.UseFont(Ris, 8)

        'riga 0     
        OBJ1.ShowTextAt(128, 27, CF) 'CF
        ' The sheet number fills two boxes right-aligned. "12" puts 1 at x 544 and 2 at x 560,
        ' while "7" leaves the first box blank and puts 7 at x 560. An empty MODULO, or one longer
        ' than two characters, prints no sheet number.
        If Len(MODULO) = 2 Then
            Mod1 = Mid(MODULO, 1, 1)
            Mod2 = Mid(MODULO, 2, 1)
            OBJ1.ShowTextAt(544, 27, Mod1) 'prima cifra modulo
            OBJ1.ShowTextAt(560, 27, Mod2) 'seconda cifra modulo
        ElseIf Len(MODULO) = 1 Then
            Mod1 = Mid(MODULO, 1, 1)
            OBJ1.ShowTextAt(560, 27, Mod1) 'prima cifra modulo
        End If

        'Riga 1     
        Riga = 87
        ' Each Riga is a y position, and rows lower on the form have larger values. Row 1 is at 87
        ' and row 6 at 280.
        OBJ1.ShowTextAt(137, Riga, FormattaADestra(Dato(894), 23, 2)) 'Importo dovute
        ' When Prova is True, the input is overwritten with fixed values, so the flag and both
        ' split fields are always printed. The change is visible to the caller.
        If Prova Then Dato(895) = "1"
        ' CBool("") throws, so an empty flag is turned into "0" (False) before conversion. This
        ' writes into the caller's array, because the array is passed by reference even though the
        ' parameter is ByVal.
        If Len(Dato(895)) = 0 Then Dato(895) = "0"
        OBJ1.ShowTextAt(275, Riga, DaBooleanAX(CBool(Dato(895)))) 'Rav Rete'
        If Prova Then Dato(896) = "XX-XX"
        ' The value holds two parts joined by the first hyphen, and a lone "-" means both are
        ' blank. For example, "12-AB" gives PosSep = 3, so "12" goes right-aligned at x 303 and
        ' "AB" at x 333. With no hyphen, PosSep is 0, so the left part is skipped and the whole
        ' string goes at x 333. With a trailing hyphen, the right part is skipped. An empty value
        ' prints nothing.
        If Dato(896) <> "-" Then
            PosSep = CShort(InStr(1, Dato(896), "-"))
            If PosSep > 0 Then OBJ1.ShowTextAt(303, Riga, FormattaADestra(Mid(Dato(896), 1, PosSep - 1), 4, 2))
            If PosSep < Len(Dato(896)) Then OBJ1.ShowTextAt(333, Riga, Trim(Mid(Dato(896), PosSep + 1, 255)))
        End If
        If Prova Then Dato(897) = "XX-XX"
        ' Same split as Dato(896), with the two parts at x 364 and x 399.
        If Dato(897) <> "-" Then
            PosSep = CShort(InStr(1, Dato(897), "-"))
            If PosSep > 0 Then OBJ1.ShowTextAt(364, Riga, FormattaADestra(Mid(Dato(897), 1, PosSep - 1), 4, 2))
            If PosSep < Len(Dato(897)) Then OBJ1.ShowTextAt(399, Riga, Trim(Mid(Dato(897), PosSep + 1, 255)))
        End If
        OBJ1.ShowTextAt(445, Riga, FormattaADestra(Dato(898), 20, 2)) 'totale dovute

        'Riga 2
        Riga = 125
        OBJ1.ShowTextAt(137, Riga, FormattaADestra(Dato(899), 11, 2)) 'Ord
        OBJ1.ShowTextAt(223, Riga, FormattaADestra(Dato(900), 11, 2)) 'Inter
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(901), 11, 2)) 'Sanz
        OBJ1.ShowTextAt(397, Riga, FormattaADestra(Dato(902), 11, 2)) 'Tasco
        OBJ1.ShowTextAt(482, Riga, FormattaADestra(Dato(903), 11, 2)) 'totale

        'Riga 3
        Riga = 161
        OBJ1.ShowTextAt(137, Riga, FormattaADestra(Dato(904), 11, 2)) 'Ord
        OBJ1.ShowTextAt(223, Riga, FormattaADestra(Dato(905), 11, 2)) 'Inter
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(906), 11, 2)) 'Sanz
        OBJ1.ShowTextAt(397, Riga, FormattaADestra(Dato(907), 11, 2)) 'Tasco
        OBJ1.ShowTextAt(482, Riga, FormattaADestra(Dato(908), 11, 2)) 'totale

        'riga 4
        Riga = 196
        OBJ1.ShowTextAt(137, Riga, FormattaADestra(Dato(909), 11, 2)) 'Tot Ordin
        OBJ1.ShowTextAt(230, Riga, FormattaADestra(Dato(910), 11, 2)) 'Tot Interc
        OBJ1.ShowTextAt(338, Riga, FormattaADestra(Dato(911), 11, 2)) 'Tot Occasio

        'riga 5
        Riga = 243
        OBJ1.ShowTextAt(137, Riga, FormattaADestra(Dato(914), 20, 2)) 'RICAVI COMPES
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(915), 20, 2)) 'RICAVI COMPES
        OBJ1.ShowTextAt(475, Riga, FormattaADestra(Dato(916), 7, 3)) 'RICAVI COMPES

        'riga 6
        OBJ1.ShowTextAt(137, 280, FormattaADestra(Dato(920), 11, 2)) ' totale ricav
        ' The document is passed on only after every field is written, so any new ShowTextAt must
        ' come before this call.
        SalvaFile(OBJ1)
    End Sub
    ''' <summary>
    ''' Fills sheet 11 from template 11.pdf. Dato(1) to Dato(46) are each written unformatted into
    ''' their own box, so the array must reach index 46.
    ''' </summary>
    Public Sub CreaFoglio11(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim OBJ1 As New PDFCreatorPilotLib.PDFDocument4
        Dim Ris As Integer
        Dim PosSep As Short = 0
        Dim Mod1 As String = ""
        Dim Mod2 As String = ""
        Dim Riga As Integer = 0


        OBJ1.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")
        OBJ1.Open("" & PathModelli & "\" & "11.pdf", "")
        Ris = OBJ1.AddFont("Lucida Console")
        OBJ1.UseFont(Ris, 8)

        'riga 0     
        OBJ1.ShowTextAt(128, 27, CF) 'CF
        If Len(MODULO) = 2 Then
            Mod1 = Mid(MODULO, 1, 1)
            Mod2 = Mid(MODULO, 2, 1)
            OBJ1.ShowTextAt(544, 27, Mod1) 'prima cifra modulo
            OBJ1.ShowTextAt(560, 27, Mod2) 'seconda cifra modulo
        ElseIf Len(MODULO) = 1 Then
            Mod1 = Mid(MODULO, 1, 1)
            OBJ1.ShowTextAt(560, 27, Mod1) 'prima cifra modulo
        End If

        'Riga 1     
        Riga = 64
        ' Row 1 starts one box further right (x 154) than rows 2 and 3 (x 130), so it holds 19
        ' values against 20.
        OBJ1.ShowTextAt(154, Riga, Dato(1)) 'ennesimo
        OBJ1.ShowTextAt(176, Riga, Dato(2)) 'ennesimo
        OBJ1.ShowTextAt(199, Riga, Dato(3)) 'ennesimo
        OBJ1.ShowTextAt(221, Riga, Dato(4)) 'ennesimo
        OBJ1.ShowTextAt(243, Riga, Dato(5)) 'ennesimo
        OBJ1.ShowTextAt(263, Riga, Dato(6)) 'ennesimo
        OBJ1.ShowTextAt(285, Riga, Dato(7)) 'ennesimo
        OBJ1.ShowTextAt(307, Riga, Dato(8)) 'ennesimo
        OBJ1.ShowTextAt(327, Riga, Dato(9)) 'ennesimo
        OBJ1.ShowTextAt(349, Riga, Dato(10)) 'ennesimo
        OBJ1.ShowTextAt(373, Riga, Dato(11)) 'ennesimo
        OBJ1.ShowTextAt(394, Riga, Dato(12)) 'ennesimo
        OBJ1.ShowTextAt(415, Riga, Dato(13)) 'ennesimo
        OBJ1.ShowTextAt(438, Riga, Dato(14)) 'ennesimo
        OBJ1.ShowTextAt(458, Riga, Dato(15)) 'ennesimo
        OBJ1.ShowTextAt(481, Riga, Dato(16)) 'ennesimo
        OBJ1.ShowTextAt(501, Riga, Dato(17)) 'ennesimo
        OBJ1.ShowTextAt(523, Riga, Dato(18)) 'ennesimo
        OBJ1.ShowTextAt(544, Riga, Dato(19)) 'ennesimo


        'Riga 2
        Riga = 88
        OBJ1.ShowTextAt(130, Riga, Dato(20)) 'ennesimo
        OBJ1.ShowTextAt(154, Riga, Dato(21)) 'ennesimo
        OBJ1.ShowTextAt(176, Riga, Dato(22)) 'ennesimo
        OBJ1.ShowTextAt(199, Riga, Dato(23)) 'ennesimo
        OBJ1.ShowTextAt(221, Riga, Dato(24)) 'ennesimo
        OBJ1.ShowTextAt(243, Riga, Dato(25)) 'ennesimo
        OBJ1.ShowTextAt(263, Riga, Dato(26)) 'ennesimo
        OBJ1.ShowTextAt(285, Riga, Dato(27)) 'ennesimo
        OBJ1.ShowTextAt(307, Riga, Dato(28)) 'ennesimo
        OBJ1.ShowTextAt(327, Riga, Dato(29)) 'ennesimo
        OBJ1.ShowTextAt(349, Riga, Dato(30)) 'ennesimo
        OBJ1.ShowTextAt(373, Riga, Dato(31)) 'ennesimo
        OBJ1.ShowTextAt(394, Riga, Dato(32)) 'ennesimo
        OBJ1.ShowTextAt(415, Riga, Dato(33)) 'ennesimo
        OBJ1.ShowTextAt(438, Riga, Dato(34)) 'ennesimo
        OBJ1.ShowTextAt(458, Riga, Dato(35)) 'ennesimo
        OBJ1.ShowTextAt(481, Riga, Dato(36)) 'ennesimo
        OBJ1.ShowTextAt(501, Riga, Dato(37)) 'ennesimo
        OBJ1.ShowTextAt(523, Riga, Dato(38)) 'ennesimo
        OBJ1.ShowTextAt(544, Riga, Dato(39)) 'ennesimo

        'Riga 3
        Riga = 109
        OBJ1.ShowTextAt(130, Riga, Dato(40)) 'ennesimo
        OBJ1.ShowTextAt(154, Riga, Dato(41)) 'ennesimo
        OBJ1.ShowTextAt(176, Riga, Dato(42)) 'ennesimo
        OBJ1.ShowTextAt(198, Riga, Dato(43)) 'ennesimo
        OBJ1.ShowTextAt(220, Riga, Dato(44)) 'ennesimo
        OBJ1.ShowTextAt(242, Riga, Dato(45)) 'ennesimo
        OBJ1.ShowTextAt(262, Riga, Dato(46)) 'ennesimo
        ' Every field must be written before this call.
        SalvaFile(OBJ1)
    End Sub

    ''' <summary>
    ''' Fills sheet 12 from template 12.pdf and reads indexes up to 138. Indexes between the printed
    ''' ones, such as 22 to 28, 31, 40, 43 to 51, 63 to 70, 74 to 100 and 109 to 130, are not
    ''' printed here.
    ''' </summary>
    Public Sub CreaFoglio12(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim OBJ1 As New PDFCreatorPilotLib.PDFDocument4
        Dim Ris As Integer
        Dim PosSep As Short = 0
        Dim Mod1 As String = ""
        Dim Mod2 As String = ""
        Dim Riga As Integer = 0

        OBJ1.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")
        OBJ1.Open("" & PathModelli & "\" & "12.pdf", "")
        Ris = OBJ1.AddFont("Lucida Console")
        OBJ1.UseFont(Ris, 8)

        'riga 0     
        OBJ1.ShowTextAt(128, 27, CF) 'CF
        If Len(MODULO) = 2 Then
            Mod1 = Mid(MODULO, 1, 1)
            Mod2 = Mid(MODULO, 2, 1)
            OBJ1.ShowTextAt(544, 27, Mod1) 'prima cifra modulolo
            OBJ1.ShowTextAt(560, 27, Mod2) 'seconda cifra modulo
        ElseIf Len(MODULO) = 1 Then
            Mod1 = Mid(MODULO, 1, 1)
            OBJ1.ShowTextAt(560, 27, Mod1) 'prima cifra modulo
        End If

        'Matricola
        Riga = 111
        OBJ1.ShowTextAt(131, Riga, Dato(1))

        'Riga 1     
        Riga = 146
        OBJ1.ShowTextAt(168, Riga, Dato(2)) 'anno imposta 
        If Prova Then Dato(3) = "1"
        ' As on sheet 10, an empty flag becomes "0" (False) before CBool converts it.
        If Len(Dato(3)) = 0 Then Dato(3) = "0"
        OBJ1.ShowTextAt(225, Riga, DaBooleanAX(CBool(Dato(3)))) 'ripianti 
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(4), 18, 2)) 'corr. delib.
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(5), 18, 2)) 'risarc. danani

        'Riga 2
        Riga = 183
        OBJ1.ShowTextAt(131, Riga, Dato(6)) 'mese imposta 
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(7), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(8), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(9), 18, 2)) 'risarc. danari

        'Riga 3
        Riga = 219
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(10), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(11), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(12), 18, 2)) 'risarc. danari

        'Riga 4
        Riga = 255
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(13), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(14), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(15), 18, 2)) 'risarc. danari

        'Riga 5
        Riga = 292
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(16), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(17), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(18), 18, 2)) 'risarc. danari

        'Riga 6
        Riga = 327
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(19), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(20), 18, 2)) 'corrisp. richie
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(21), 18, 2)) 'risarc. danari

        'Riga 7
        Riga = 363
        ' Codes are printed as given, without padding.
        OBJ1.ShowTextAt(168, Riga, Dato(29)) 'codice comune 
        OBJ1.ShowTextAt(312, Riga, Dato(30)) ' comune urbano 

        'Riga 8
        Riga = 398
        OBJ1.ShowTextAt(168, Riga, Dato(32)) 'codice comune 
        OBJ1.ShowTextAt(312, Riga, Dato(33)) ' comune urbano

        'Riga 9
        Riga = 435
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(34), 18, 2)) ' importo
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(35), 18, 2)) ' spese
        If Prova Then Dato(36) = "1"
        If Len(Dato(36)) = 0 Then Dato(36) = "0"
        OBJ1.ShowTextAt(464, Riga, DaBooleanAX(CBool(Dato(36)))) 'codice comune 

        'Riga 10
        Riga = 471
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(37), 18, 2)) 'spesa compens
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(38), 18, 2)) ' Altre spese
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(39), 18, 2)) 'CIN 

        'Riga 11
        Riga = 508
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(41), 18, 2)) 'acconti vers.
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(42), 18, 2)) ' TASI comunale

        'Riga 12
        Riga = 534
        OBJ1.ShowTextAt(312, Riga, Dato(52)) ' mese rateizzaz.
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(53), 18, 2)) 'importo dovuto

        'Riga 13
        Riga = 557
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(54), 18, 2)) 'Imposta denun
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(55), 18, 2)) 'Riduz. Imposta
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(56), 18, 2)) ' Imposta dovut

        'Riga 14
        Riga = 581
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(57), 18, 2)) 'saldo complessi
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(58), 18, 2)) 'saldo TASI car
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(59), 18, 2)) ' totale saldo

        'Riga 15
        Riga = 603
        OBJ1.ShowTextAt(168, Riga, FormattaADestra(Dato(60), 18, 2)) 'acconti versam
        OBJ1.ShowTextAt(312, Riga, FormattaADestra(Dato(61), 18, 2)) 'TASI acconto 
        OBJ1.ShowTextAt(466, Riga, FormattaADestra(Dato(62), 18, 2)) 'totale acconti

        'Riga 19
        Riga = 637
        OBJ1.ShowTextAt(140, Riga, Dato(71)) 'prima rata 
        OBJ1.ShowTextAt(291, Riga, Dato(72)) 'seconda rata 
        OBJ1.ShowTextAt(444, Riga, Dato(73)) 'terza rata  

        'Riga 21
        Riga = 685
        ' The tribute code is printed as given, while the amounts on this row use a width of 13.
        OBJ1.ShowTextAt(140, Riga, Dato(101)) 'codice tributo 
        OBJ1.ShowTextAt(291, Riga, FormattaADestra(Dato(102), 13, 2)) 'imposta dovuta
        OBJ1.ShowTextAt(377, Riga, FormattaADestra(Dato(103), 13, 2)) 'fabbricati rur
        OBJ1.ShowTextAt(477, Riga, FormattaADestra(Dato(104), 13, 2)) ' imposta dovut

        'Riga 22
        Riga = 709
        OBJ1.ShowTextAt(140, Riga, Dato(105)) 'codice tributo 
        OBJ1.ShowTextAt(291, Riga, FormattaADestra(Dato(106), 13, 2)) 'imposta dovuta
        OBJ1.ShowTextAt(377, Riga, FormattaADestra(Dato(107), 13, 2)) 'fabbricati rur
        OBJ1.ShowTextAt(477, Riga, FormattaADestra(Dato(108), 13, 2)) ' imposta dovut

        'Riga 25
        Riga = 760
        OBJ1.ShowTextAt(157, Riga, FormattaADestra(Dato(131), 11, 2)) ' prima rata 
        OBJ1.ShowTextAt(257, Riga, FormattaADestra(Dato(132), 11, 2)) ' seconda rata
        OBJ1.ShowTextAt(396, Riga, FormattaADestra(Dato(133), 11, 2)) ' terza rata 
        OBJ1.ShowTextAt(490, Riga, FormattaADestra(Dato(134), 11, 2)) ' saldo rata 

        'ennesimo
        Riga = 796
        OBJ1.ShowTextAt(157, Riga, FormattaADestra(Dato(135), 11, 2)) ' prima rata 
        OBJ1.ShowTextAt(257, Riga, FormattaADestra(Dato(136), 11, 2)) ' seconda rata
        OBJ1.ShowTextAt(396, Riga, FormattaADestra(Dato(137), 11, 2)) ' terza rata 
        OBJ1.ShowTextAt(490, Riga, FormattaADestra(Dato(138), 11, 2)) ' saldo rata 
        ' Every field must be written before this call.
        SalvaFile(OBJ1)
    End Sub

End Class
