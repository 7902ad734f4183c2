' Builds the sheets of a multi-page printed model for one company and one record ID. It reads
' ADODB recordsets and copies their values into string arrays, one array per sheet, which are then
' handed to the CreaFoglio methods. IniziaStampa first resets the list and PDF state, stores the
' model path and ID, and opens the database. It goes on only if ControllaEsistenzaModelli accepts
' the path. It then reads the company, the frontispiece and the CT row once, and for each
' recipient row in table D builds the recipient sheet plus, per module, the sheets fed by G1, G2,
' G3, H and L. Shared fields such as Base, CFAZ and CFAZINTERO carry values from the company read
' into every later sheet, so that read has to come first.
Imports System.Windows.Forms
Imports ADODB

Partial Public Class clsStampaModelloOrdinario
    ''' <summary>
    ''' Returns True only when ControllaEsistenzaModelli accepts Path and no error ends the run
    ''' early. Idc and CodiceAzienda select the rows in every query. A nonzero Progressivo limits
    ''' the recipients to that one PROGRESSIVO. CampoDOrdinamento names the column used in ORDER BY,
    ''' and, when CampoOrdinamentoDaStampare is not empty, also the column compared against that
    ''' value. If the error handler exits early, the result is whatever was last assigned to
    ''' IniziaStampa.
    ''' </summary>
    Public Function IniziaStampa(Path As String, Idc As String, iStringaConnessioneDB As String, CodiceAzienda As String, Optional ByVal Progressivo As Long = 0, Optional ByVal CampoDOrdinamento As String = "PROGRESSIVO", Optional ByVal CampoOrdinamentoDaStampare As String = "") As Boolean
        IniziaStampa = True
        ' From here on, any runtime error jumps to errori. That includes converting a DBNull field
        ' value to String in the many plain field assignments below. GestioneERRORE then decides
        ' whether execution resumes at the next statement or the function exits.
        On Error GoTo errori
        ' Each sheet array is indexed by the number at the end of its source field name, so each
        ' upper bound covers the highest slot filled below. For example, F8 reaches 746, F10
        ' reaches 893, F11 reaches 920 and f14 reaches 138. Index 0 is unused except for F3(0).
        ' Slots that no field maps to are simply left as they were cleared.
        Dim F1(23) As String
        Dim F2(9) As String
        Dim F3(40) As String
        Dim F4(167) As String
        Dim f5(427) As String
        Dim F6(566) As String
        Dim F7(67) As String
        Dim F8(746) As String
        Dim F9(76) As String
        Dim F10(893) As String
        Dim F11(930) As String
        Dim F12(48) As String
        Dim F13(416) As String
        Dim f14(138) As String
        ' F81 to F85 each hold twelve single-character boxes in slots 1 to 12. They are derived
        ' from F9(8), F9(36), F9(38), F9(42) and F9(48) further down.
        Dim F81(12) As String
        Dim F82(12) As String
        Dim F83(12) As String
        Dim F84(12) As String
        Dim F85(12) As String
        ' Slots 1 to 16 hold one character each of a 16-character code. A longer code would index
        ' past the upper bound of 16, and the error would go to errori.
        Dim RCFSPEZZATO(16) As String
        Dim CFVuoto(16) As String
        Dim CFRAPPRESENTANTE As String = ""
        Dim CARICARAPPRESENTANTE As String = ""
        Dim COGNOMERAPPRESENTANTE As String = ""
        Dim NOMERAPPRESENTANTE As String = ""
        Dim COMUNEAZ As String = ""
        Dim PROVINCIAAZ As String = ""
        Dim CAPAZ As String = ""
        Dim INDIRIZZOAZ As String = ""
        Dim CODICEATTIVITAAZ As String = ""
        Dim CODICESEDEAZ As String = ""
        Dim DATAFIRMA As String = ""
        ' Each of these recordsets is replaced by a New instance right before it is opened. The
        ' instances created here exist only so the variables start out non-empty.
        Dim RsFR As New ADODB.Recordset
        Dim RsCT As New ADODB.Recordset
        Dim RsFD As New ADODB.Recordset
        Dim RsFG1 As New ADODB.Recordset
        Dim RsFH As New ADODB.Recordset
        Dim RsFL As New ADODB.Recordset

        ' Clears the list view and PDFPrincipale before anything is read, so nothing from a
        ' previous call remains in that list or in PDFPrincipale.
        FrmL.lstvLista.Items.Clear()
        PDFPrincipale = Nothing

        PathModelli = Path
        IDs = Idc
        ' Base, opened here, is the connection used by every Open below. It is closed only at the
        ' normal end of the function.
        ApriDataBase(iStringaConnessioneDB)

        ' If ControllaEsistenzaModelli returns False, the whole If block is skipped. Control goes
        ' straight to closing Base, and the function returns False.
        IniziaStampa = ControllaEsistenzaModelli(Path)
        If IniziaStampa Then
            Dim x1 As Integer
            Dim Lunghezza As Integer

            ' CFVuoto stays all blank. It is passed to CreaFoglio2 in place of CFAZ when the CT
            ' table has no matching row.
            For x As Integer = 0 To 16
                CFVuoto(x) = ""
            Next

            ' For example, Progressivo 5 gives " AND PROGRESSIVO=5 ", which is appended to the D
            ' query. With 0 the field is not assigned here, so the query uses whatever
            ' FiltroSingoloProgressivo already holds.
            If Progressivo <> 0 Then
                FiltroSingoloProgressivo = " AND PROGRESSIVO=" & Progressivo & " "
            End If

            ' Val keeps only the leading numeric part of Idc. For example, "12abc" becomes "12"
            ' and "abc" becomes "0", so IdcSql is always a bare number. Doubling single quotes
            ' lets CodiceAzienda sit inside a quoted SQL literal, so "O'K" becomes 'O''K'.
            Dim IdcSql As String = CStr(Val(Idc))
            Dim CodiceAziendaSql As String = Replace(CodiceAzienda, "'", "''")
            ' The column name is pasted unquoted into ORDER BY and into the optional filter.
            ' Anything other than letters, digits and underscores, such as "PROGRESSIVO DESC",
            ' falls back to PROGRESSIVO. The & "" turns Nothing into an empty string before the
            ' match.
            If Not System.Text.RegularExpressions.Regex.IsMatch(CampoDOrdinamento & "", "^[A-Za-z0-9_]*$") Then
                CampoDOrdinamento = "PROGRESSIVO"
            End If

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' The progress form is created and shown for this run. Nothing in this method closes
            ' it.
            frmProg = New frmProgresso
            frmProg.Show()
            ' When a CU2019.sln file exists in the application's startup folder, no company or
            ' recipient rows are read. Every company field is filled with runs of "X" instead, and
            ' every sheet is built exactly once from those values and blank arrays.
            If System.IO.File.Exists(Application.StartupPath & "\" & "CU2019.sln") Then
                Prova = True
                CFAZINTERO = "XXXXXXXXXXXXXXXX"
                For a As Integer = 1 To 16
                    CFAZ(a) = "X"
                Next
                DENOMINAZIONEAZ = "XXXXXXXXXXXXXXX"
                NOMEAZ = "XXXXXXXXXXXXXXX"
                TELAZ = "XXXXXXXXXXXXXXX"
                EMAILAZ = "XXXXXXXXXXXXXXX"
                For a1 As Integer = 1 To 16
                    RCFSPEZZATO(a1) = "X"
                Next
                CFRAPPRESENTANTE = "XXXXXXXXXXXXXXXX"
                CARICARAPPRESENTANTE = "XXXXXX"
                COGNOMERAPPRESENTANTE = "XXXXXXXXXXXXXXX"
                NOMERAPPRESENTANTE = "XXXXXXXXXXXXXXX"
                CFINTERMEDIARIO = "XXXXXXXXXXXXXXXX"
                COMUNEAZ = "XXXXXXXXXXXXXXXX"
                PROVINCIAAZ = "XX"
                CAPAZ = "XXXXX"
                INDIRIZZOAZ = "XXXXXXXXXXXXXXXX"
                CODICEATTIVITAAZ = "XXX"
                CODICESEDEAZ = "XXX"
                ' Each sheet array goes through SvuotaCampi with start index 0 and its Length, so
                ' that every page built in this branch starts from blank slots.
                SvuotaCampi(F1, 0, F1.Length)
                SvuotaCampi(F2, 0, F2.Length)
                SvuotaCampi(F3, 0, F3.Length)

                SvuotaCampi(F4, 0, F4.Length)

                SvuotaCampi(f5, 0, f5.Length)

                SvuotaCampi(F6, 0, F6.Length)
                SvuotaCampi(F7, 0, F7.Length)

                SvuotaCampi(F8, 0, F8.Length)
                SvuotaCampi(F9, 0, F9.Length)
                SvuotaCampi(F10, 0, F10.Length)
                SvuotaCampi(F11, 0, F11.Length)
                SvuotaCampi(F12, 0, F12.Length)
                SvuotaCampi(F13, 0, F13.Length)
                SvuotaCampi(f14, 0, f14.Length)
                SvuotaCampi(F81, 0, F81.Length)
                SvuotaCampi(F82, 0, F82.Length)
                SvuotaCampi(F83, 0, F83.Length)
                SvuotaCampi(F84, 0, F84.Length)
                SvuotaCampi(F85, 0, F85.Length)

                ' In this branch every per-module sheet receives progressive "0", module "XX" and
                ' the all-X company code. The recipient loop passes the G1, H or L row's
                ' PROGRESSIVO and MODULO in those same positions.
                CreaFoglio1(F1, CFAZ, RCFSPEZZATO)

                CreaFoglio2(F2, CFAZ)

                CreaFoglio3(F3)

                CreaFoglio4(F4, "0", "XX", CFAZINTERO)

                CreaFoglio5(f5, "0", "XX", CFAZINTERO)

                CreaFoglio6(F6, "0", "XX", CFAZINTERO)

                ' The array numbers and the CreaFoglio numbers stop lining up here. CreaFoglio7
                ' takes F8 plus F7, CreaFoglio8 takes F9 plus F81 to F85, CreaFoglio9 to 11 take
                ' F10 to F12, CreaFoglio12 takes f14 and CreaFoglio13 takes F13. The recipient
                ' loop below keeps the same pairing.
                CreaFoglio7(F8, "0", "XX", CFAZINTERO, F7)

                CreaFoglio8(F9, "0", "XX", CFAZINTERO, F81, F82, F83, F84, F85)
                CreaFoglio9(F10, "0", "XX", CFAZINTERO)
                CreaFoglio10(F11, "0", "XX", CFAZINTERO)
                CreaFoglio11(F12, "0", "XX", CFAZINTERO)
                CreaFoglio12(f14, "0", "XX", CFAZINTERO)
                CreaFoglio13(F13, "0", "XX", CFAZINTERO)
            Else

                RsFR = New ADODB.Recordset
                ' Reads the company row that supplies the shared fields used on the frontispiece
                ' and on every recipient sheet. If no row matches, those fields keep whatever
                ' values they held before this call.
                RsFR.Open("SELECT * FROM AB_AZIENDE WHERE CodiceAz='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If RsFR.EOF = False Then

                    ' The whole code goes to CFAZINTERO, and each character goes to its own slot
                    ' of CFAZ starting at 1. For example, "ABC" gives CFAZ(1)="A", CFAZ(2)="B" and
                    ' CFAZ(3)="C". Slots beyond the code's length are not touched here.
                    CFAZINTERO = RsFR.Fields("CF").Value
                    If Len(RsFR.Fields("CF").Value) > 0 Then

                        Lunghezza = Len(RsFR.Fields("CF").Value)
                        For x1 = 1 To Lunghezza
                            CFAZ(x1) = Mid(RsFR.Fields("CF").Value, x1, 1)
                        Next

                    End If

                    ' When PERSONA is True, COGNOME and NOME fill the two name fields separately.
                    ' Otherwise RS fills DENOMINAZIONEAZ and NOMEAZ is set to blank.
                    If RsFR.Fields("PERSONA").Value = True Then
                        DENOMINAZIONEAZ = RsFR.Fields("COGNOME").Value
                        NOMEAZ = RsFR.Fields("NOME").Value
                    Else
                        DENOMINAZIONEAZ = RsFR.Fields("RS").Value
                        NOMEAZ = ""
                    End If

                    ' These plain assignments have no IsDBNull guard. A NULL column raises a
                    ' conversion error that goes to errori, and the field keeps its previous value
                    ' if the handler resumes.
                    TELAZ = RsFR.Fields("TEL_FAX").Value
                    EMAILAZ = RsFR.Fields("EMAIL").Value

                    ' The representative's code is split character by character into RCFSPEZZATO in
                    ' the same way.
                    If Len(RsFR.Fields("RCFRS").Value) > 0 Then

                        Lunghezza = Len(RsFR.Fields("RCFRS").Value)
                        For x1 = 1 To Lunghezza
                            RCFSPEZZATO(x1) = Mid(RsFR.Fields("RCFRS").Value, x1, 1)
                        Next

                    End If
                    ' The representative and intermediary fields set here are used only on the
                    ' frontispiece (F1). The address, activity and site fields are copied into F3
                    ' for every recipient.
                    CFRAPPRESENTANTE = RsFR.Fields("RCF").Value
                    CARICARAPPRESENTANTE = RsFR.Fields("RCODICECARICA").Value
                    COGNOMERAPPRESENTANTE = RsFR.Fields("RCOGNOME").Value
                    NOMERAPPRESENTANTE = RsFR.Fields("RNOME").Value
                    CFINTERMEDIARIO = RsFR.Fields("INTCF").Value
                    COMUNEAZ = RsFR.Fields("COMUNE").Value
                    PROVINCIAAZ = RsFR.Fields("PR").Value
                    CAPAZ = RsFR.Fields("CAP").Value
                    INDIRIZZOAZ = RsFR.Fields("INDIRIZZO").Value
                    CODICEATTIVITAAZ = RsFR.Fields("CODICEATTIVITA").Value
                    CODICESEDEAZ = RsFR.Fields("CODICESEDE").Value 'attenzione
                End If
                RsFR.Close()
                RsFR = Nothing

                RsFR = New ADODB.Recordset
                ' The frontispiece row is matched by the numeric ID and the company code. If it is
                ' missing, F1 is never filled, but CreaFoglio1 is still called below.
                RsFR.Open("SELECT * FROM AB_FRONTESPIZIO WHERE ID=" & IdcSql & "  AND CodiceAz='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If RsFR.EOF = False Then

                    ' The slots of F1 are assigned in the order CreaFoglio1 expects. Slots 11 and
                    ' 16 are always blank.
                    SvuotaCampi(F1, 0, F1.Length)
                    F1(1) = ""
                    F1(2) = ""
                    ' TIPOINVIO picks which of two boxes gets the "X". A value of "1" marks slot
                    ' 2, and "2" marks slot 1. Any other value, including NULL (which becomes ""
                    ' through & ""), leaves both boxes blank.
                    Select Case RsFR.Fields("TIPOINVIO").Value & ""

                        Case "1"
                            F1(1) = ""
                            F1(2) = "X"

                        Case "2"
                            F1(1) = "X"
                            F1(2) = ""

                    End Select
                    ' A nonzero EVENTIECCEZIONALI value is copied as text. Zero leaves slot 3 as
                    ' SvuotaCampi left it.
                    If RsFR.Fields("EVENTIECCEZIONALI").Value <> 0 Then
                        F1(3) = RsFR.Fields("EVENTIECCEZIONALI").Value
                    End If

                    F1(4) = CFAZINTERO
                    F1(5) = DENOMINAZIONEAZ
                    F1(6) = NOMEAZ
                    F1(7) = TELAZ
                    F1(8) = EMAILAZ
                    F1(9) = CFRAPPRESENTANTE
                    F1(10) = CARICARAPPRESENTANTE
                    F1(11) = ""
                    F1(12) = COGNOMERAPPRESENTANTE
                    F1(13) = NOMERAPPRESENTANTE
                    ' Slot 14 is the sum of three counts. For example, NG=2, NH=1 and NL=0 give 3,
                    ' stored as the string "3". CInt raises an error on a NULL or non-numeric
                    ' value, which sends control to errori.
                    F1(14) = CInt(RsFR.Fields("NG").Value) + CInt(RsFR.Fields("NH").Value) + CInt(RsFR.Fields("NL").Value)
                    F1(15) = RsFR.Fields("CT").Value
                    F1(16) = ""
                    F1(17) = CFINTERMEDIARIO


                    F1(18) = ""
                    ' TIPO_IMPEGNO is shown only when an intermediary code is present. Trim makes
                    ' a code made only of spaces count as absent.
                    If Trim(CFINTERMEDIARIO) <> "" Then
                        F1(18) = RsFR.Fields("TIPO_IMPEGNO").Value
                    End If

                    F1(19) = ""
                    F1(20) = ""
                    F1(21) = ""
                    ' A valid date is split into day, month and year boxes. For example, 7 March
                    ' 2019 gives "07", "03" and "2019", because Format with "00" pads to two
                    ' digits. An empty or unparsable value leaves all three boxes blank.
                    If Len(RsFR.Fields("DATAIMPEGNO").Value) > 0 Then
                        If IsDate(RsFR.Fields("DATAIMPEGNO").Value) Then

                            F1(19) = Format(CDate(RsFR.Fields("DATAIMPEGNO").Value).Day, "00")
                            F1(20) = Format(CDate(RsFR.Fields("DATAIMPEGNO").Value).Month, "00")
                            F1(21) = CDate(RsFR.Fields("DATAIMPEGNO").Value).Year

                        End If
                    End If


                    ' DATAFIRMA is kept in a local variable because it is split into F3(38) to
                    ' F3(40) for every recipient, after the frontispiece recordset has been
                    ' closed.
                    DATAFIRMA = RsFR.Fields("DATAFIRMA").Value
                    ' The two signature fields are guarded with IsDBNull, so a NULL gives ""
                    ' instead of raising the conversion error that the unguarded assignments
                    ' would.
                    If IsDBNull(RsFR.Fields("FIRMASTINT").Value) = False Then
                        FIRMAINT = RsFR.Fields("FIRMASTINT").Value
                    Else
                        FIRMAINT = ""
                    End If

                    If IsDBNull(RsFR.Fields("FIRMAST").Value) = False Then
                        FIRMA = RsFR.Fields("FIRMAST").Value
                    Else
                        FIRMA = ""
                    End If
                End If
                RsFR.Close()
                RsFR = Nothing

                ' The frontispiece is built once per call, after the company and frontispiece
                ' reads and before any recipient sheet.
                CreaFoglio1(F1, CFAZ, RCFSPEZZATO)

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                RsCT = New ADODB.Recordset
                ' CT is read with the same ID and company key. At most its first row is used.
                RsCT.Open("SELECT * FROM CT WHERE ID=" & IdcSql & "  AND CodiceAz='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If RsCT.EOF = False Then

                    SvuotaCampi(F2, 0, F2.Length)
                    F2(1) = RsCT.Fields("CELLULARE").Value
                    F2(2) = RsCT.Fields("EMAIL").Value

                    F2(3) = ""
                    ' FISCONLINE is compared with True, and only then does slot 3 get an "X". Any
                    ' other value leaves it blank.
                    If RsCT.Fields("FISCONLINE").Value = True Then
                        F2(3) = "X"
                    End If
                    F2(4) = RsCT.Fields("CODSEDEENTRATEL").Value
                    F2(5) = RsCT.Fields("INTCF").Value
                    F2(6) = RsCT.Fields("INTCODSEDEENTRATEL").Value
                    F2(7) = RsCT.Fields("INTCELLULARE").Value
                    F2(8) = RsCT.Fields("INTEMAIL").Value

                    CreaFoglio2(F2, CFAZ)


                Else


                    ' Without a CT row, F2 is never filled and CFVuoto is passed instead of CFAZ,
                    ' so the code boxes on that sheet come out blank.
                    CreaFoglio2(F2, CFVuoto)

                End If

                RsCT.Close()
                RsCT = Nothing


                ' The recipient's split code is blanked before the loop and again for each
                ' recipient, so a shorter code keeps none of the previous one's characters.
                For x As Integer = 1 To 16
                    CFSPEZZATO(x) = ""
                Next

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                RsFD = New ADODB.Recordset

                ' For example, with the default column and CampoOrdinamentoDaStampare "7", the
                ' filter is " AND PROGRESSIVO='7'". Quotes in the value are doubled the same way
                ' as the company code.
                Dim FiltroCampoOrdinamento As String = ""
                If CampoOrdinamentoDaStampare <> "" Then
                    FiltroCampoOrdinamento = " AND " & CampoDOrdinamento & "='" & Replace(CampoOrdinamentoDaStampare, "'", "''") & "'"
                End If

                ' Recipients come out in the order of the chosen column. FiltroSingoloProgressivo
                ' and FiltroCampoOrdinamento can narrow the set to one progressivo and to one value
                ' of the sort column.
                RsFD.Open("SELECT * FROM D WHERE ID=" & IdcSql & "  AND CodiceAz='" & CodiceAziendaSql & "'" & FiltroSingoloProgressivo & FiltroCampoOrdinamento & " ORDER BY " & CampoDOrdinamento, Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

                ' Each D row is one recipient. Everything up to RsFD.MoveNext builds that
                ' recipient's sheets, so all of one recipient's pages are emitted before the next
                ' recipient's.
                Do Until RsFD.EOF

                    SvuotaCampi(F3, 0, F3.Length)
                    SvuotaCampi(CFSPEZZATO, 1, 16)
                    ' Slot 0 is always the literal "2018". Slots 1 to 11 repeat the company data
                    ' read earlier, identically for every recipient.
                    F3(0) = "2018"
                    F3(1) = CFAZINTERO
                    F3(2) = DENOMINAZIONEAZ
                    F3(3) = NOMEAZ
                    F3(4) = COMUNEAZ
                    F3(5) = PROVINCIAAZ
                    F3(6) = CAPAZ
                    F3(7) = INDIRIZZOAZ
                    F3(8) = TELAZ
                    F3(9) = EMAILAZ
                    F3(10) = CODICEATTIVITAAZ
                    F3(11) = CODICESEDEAZ

                    ' Slot 12 holds the recipient's whole code. Its characters go into CFSPEZZATO,
                    ' which this method never passes on, so its use lies with the shared state.
                    F3(12) = RsFD.Fields("CF").Value
                    If Len(RsFD.Fields("CF").Value) > 0 Then

                        Lunghezza = Len(RsFD.Fields("CF").Value)
                        For x1 = 1 To Lunghezza
                            CFSPEZZATO(x1) = Mid(RsFD.Fields("CF").Value, x1, 1)
                        Next

                    End If
                    F3(13) = RsFD.Fields("COGNOME").Value
                    F3(14) = RsFD.Fields("NOME").Value
                    F3(15) = RsFD.Fields("SESSO").Value
                    F3(16) = ""
                    F3(17) = ""
                    F3(18) = ""
                    ' The birth date is split like the commitment date. For example, 1 December
                    ' 1980 gives "01", "12" and "1980". A value that is not a date leaves slots 16
                    ' to 18 blank.
                    If Len(RsFD.Fields("DATANASCITA").Value) > 0 Then
                        If IsDate(RsFD.Fields("DATANASCITA").Value) Then

                            F3(16) = Format(CDate(RsFD.Fields("DATANASCITA").Value).Day, "00")
                            F3(17) = Format(CDate(RsFD.Fields("DATANASCITA").Value).Month, "00")
                            F3(18) = CDate(RsFD.Fields("DATANASCITA").Value).Year

                        End If
                    End If

                    F3(19) = RsFD.Fields("COMUNENASCITA").Value
                    F3(20) = RsFD.Fields("PRNASCITA").Value
                    F3(21) = RsFD.Fields("CATECORIEPARTICOLARI").Value
                    F3(22) = RsFD.Fields("EVENTIECCEZ").Value
                    F3(23) = RsFD.Fields("CASIDIESCLUSIONE").Value
                    F3(24) = RsFD.Fields("COMUNE2018").Value
                    F3(25) = RsFD.Fields("PR2018").Value
                    F3(26) = RsFD.Fields("CODICECOMUNE2018").Value
                    ' Only the two municipality-merger fields are guarded against NULL. When NULL,
                    ' slots 27 and 31 keep the blank value SvuotaCampi gave them.
                    If IsDBNull(RsFD.Fields("FUSIONECOMUNI2018").Value) = False Then
                        F3(27) = RsFD.Fields("FUSIONECOMUNI2018").Value
                    End If
                    F3(28) = RsFD.Fields("COMUNE2019").Value
                    F3(29) = RsFD.Fields("PR2019").Value
                    F3(30) = RsFD.Fields("CODICECOMUNE2019").Value
                    If IsDBNull(RsFD.Fields("FUSIONECOMUNI2019").Value) = False Then
                        F3(31) = RsFD.Fields("FUSIONECOMUNI2019").Value
                    End If
                    F3(32) = RsFD.Fields("RCF").Value
                    F3(33) = RsFD.Fields("ECF").Value
                    F3(34) = RsFD.Fields("ELOCALITA").Value
                    F3(35) = RsFD.Fields("EINDIRIZZO").Value
                    F3(36) = RsFD.Fields("ENORESSHUMAKER").Value
                    F3(37) = RsFD.Fields("ECODICESTATO").Value
                    F3(38) = ""
                    F3(39) = ""
                    F3(40) = ""
                    ' The signature date from the frontispiece row fills the last three slots on
                    ' every recipient sheet. When it is empty or not a date, they stay blank.
                    If Len(DATAFIRMA) > 0 Then
                        If IsDate(DATAFIRMA) Then

                            F3(38) = Format(CDate(DATAFIRMA).Day, "00")
                            F3(39) = Format(CDate(DATAFIRMA).Month, "00")
                            F3(40) = CDate(DATAFIRMA).Year

                        End If
                    End If

                    ' The recipient sheet is built before that recipient's module sheets, which
                    ' are built inside the G1 loop below.
                    CreaFoglio3(F3)


                    '---------------------------------------------------------------
                    '                          G1
                    '---------------------------------------------------------------
                    RsFG1 = New ADODB.Recordset
                    ' Each G1 row is one module of this recipient, processed in MODULO order. The
                    ' recipient's PROGRESSIVO goes into the query unquoted, as does MODULO in the
                    ' G2 and G3 queries that follow.
                    RsFG1.Open("SELECT * FROM G1 WHERE ID=" & IdcSql & " AND CodiceAz='" & CodiceAziendaSql & "' AND PROGRESSIVO=" & RsFD.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do Until RsFG1.EOF

                        ' F4 is blanked for each module, so field ranges that are not read below
                        ' never show values from the previous module.
                        SvuotaCampi(F4, 0, F4.Length)
                        Dim Campo As Integer
                        ' The field name is built from the slot number. For example, Campo 7 gives
                        ' "DB001" & "007" = "DB001007", and Campo 121 gives "DB001121". So slot n
                        ' always holds field DB001 followed by n written with three digits.
                        For Campo = 1 To 11
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 21 To 36
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        F4(51) = RsFG1.Fields("DB001051").Value
                        F4(52) = RsFG1.Fields("DB001052").Value
                        F4(53) = RsFG1.Fields("DB001053").Value
                        F4(54) = RsFG1.Fields("DB001054").Value
                        F4(55) = RsFG1.Fields("DB001055").Value

                        For Campo = 61 To 64
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 71 To 75
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 81 To 85
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 91 To 94
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        F4(101) = RsFG1.Fields("DB001101").Value
                        F4(102) = RsFG1.Fields("DB001102").Value
                        F4(111) = RsFG1.Fields("DB001111").Value
                        F4(112) = RsFG1.Fields("DB001112").Value

                        For Campo = 121 To 128
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 131 To 133
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        F4(141) = RsFG1.Fields("DB001141").Value
                        F4(142) = RsFG1.Fields("DB001142").Value
                        F4(143) = RsFG1.Fields("DB001143").Value
                        F4(151) = RsFG1.Fields("DB001151").Value
                        F4(152) = RsFG1.Fields("DB001152").Value
                        F4(153) = RsFG1.Fields("DB001153").Value

                        For Campo = 161 To 166
                            F4(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        ' Each module page receives the G1 row's PROGRESSIVO and MODULO and the
                        ' recipient's whole code from the D row.
                        CreaFoglio4(F4, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value)
                        '-------------------------------------------------------------------------------------------------------------
                        '                                         G2
                        '-------------------------------------------------------------------------------------------------------------
                        SvuotaCampi(f5, 0, f5.Length)
                        For Campo = 261 To 264
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        For Campo = 271 To 275
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        For Campo = 281 To 285
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        ' Slots 301 and 302 are read before 291 to 294. The order has no effect,
                        ' because each slot is written exactly once.
                        f5(301) = RsFG1.Fields("DB001301").Value
                        f5(302) = RsFG1.Fields("DB001302").Value
                        For Campo = 291 To 294
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 311 To 312
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        For Campo = 321 To 328
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 331 To 333
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        For Campo = 341 To 352
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 361 To 380
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 391 To 398
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        f5(399) = RsFG1.Fields("DB001399").Value

                        For Campo = 411 To 413
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 415 To 427
                            f5(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        CreaFoglio5(f5, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value)

                        '-------------------------------------------------------------------------------------------------------------
                        '                                         G3
                        '-------------------------------------------------------------------------------------------------------------
                        SvuotaCampi(F6, 0, F6.Length)
                        For Campo = 431 To 444
                            F6(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        For Campo = 455 To 479
                            F6(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo

                        For Campo = 481 To 488
                            F6(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        ' Slot 489 joins two fields with a hyphen. For example, "12" and "5" give
                        ' "12-5". Two empty values give "-".
                        F6(489) = RsFG1.Fields("DB001A89").Value & "-" & RsFG1.Fields("DB001B89").Value
                        For Campo = 490 To 495
                            F6(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        For Campo = 496 To 501
                            F6(Campo) = RsFG1.Fields("DB001" & Format$(Campo, "000")).Value
                        Next Campo
                        ' G2 is matched on ID, company, progressive and module. Without a row,
                        ' slots 511 to 566 of F6 stay blank, but CreaFoglio6 is still called.
                        Dim RsG2 As New ADODB.Recordset
                        RsG2.Open("SELECT * FROM G2 WHERE ID=" & IdcSql & " AND CodiceAz='" & CodiceAziendaSql & "' AND PROGRESSIVO=" & RsFD.Fields("PROGRESSIVO").Value & " AND MODULO=" & RsFG1.Fields("MODULO").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If RsG2.EOF = False Then

                            For Campo = 511 To 522
                                F6(Campo) = RsG2.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 531 To 554
                                F6(Campo) = RsG2.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 561 To 566
                                F6(Campo) = RsG2.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                        End If

                        RsG2.Close()
                        RsG2 = Nothing
                        CreaFoglio6(F6, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value)

                        '-------------------------------------------------------------------------------------------------------------
                        '                                         G4
                        '-------------------------------------------------------------------------------------------------------------
                        SvuotaCampi(F8, 0, F8.Length)
                        SvuotaCampi(F7, 0, F7.Length)
                        SvuotaCampi(F9, 0, F9.Length)
                        SvuotaCampi(F81, 0, F81.Length)
                        SvuotaCampi(F82, 0, F82.Length)
                        SvuotaCampi(F83, 0, F83.Length)
                        SvuotaCampi(F84, 0, F84.Length)
                        SvuotaCampi(F85, 0, F85.Length)
                        SvuotaCampi(F10, 0, F10.Length)
                        SvuotaCampi(F11, 0, F11.Length)
                        SvuotaCampi(F12, 1, F12.Length)


                        Dim RsG3 As New ADODB.Recordset
                        ' The same G2 row is opened again for sheets 7 and 8. Both of those sheets
                        ' are built only inside this If, so a module without a G2 row has neither
                        ' sheet.
                        RsG3.Open("SELECT * FROM G2 WHERE ID=" & IdcSql & " AND CodiceAz='" & CodiceAziendaSql & "' AND PROGRESSIVO=" & RsFD.Fields("PROGRESSIVO").Value & " AND MODULO=" & RsFG1.Fields("MODULO").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If RsG3.EOF = False Then
                            ' F8 reuses the slot numbers 531 to 566 that F6 also fills from this
                            ' row, and adds ranges 571 to 613 and 701 to 746.
                            For Campo = 531 To 554
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 561 To 566
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo
                            For Campo = 571 To 579
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 580 To 589
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo
                            For Campo = 590 To 592
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 595 To 602
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 611 To 613
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            '-----------------------------MONOPAGINA QUADRO 6---------------------------------------------------------
                            If RsG3.Fields("DB601001").Value = True Then
                                ' DB601001 is copied only when it is True. Assigning True to a
                                ' String slot stores "True", and otherwise the slot stays blank.
                                F7(1) = RsG3.Fields("DB601001").Value
                            End If
                            F7(2) = RsG3.Fields("DB601004").Value
                            F7(3) = RsG3.Fields("DB601005").Value

                            ' The first character field marks one box. "F" marks slot 4 and "D"
                            ' marks slot 5. This group has no "A" box.
                            Select Case RsG3.Fields("DB602001").Value & ""
                                Case "F"
                                    F7(4) = "X"
                                Case "D"
                                    F7(5) = "X"
                            End Select

                            F7(6) = RsG3.Fields("DB602004").Value
                            F7(7) = RsG3.Fields("DB602005").Value
                            F7(8) = RsG3.Fields("DB602006").Value

                            ' A non-empty B07 text takes precedence. Otherwise the A07 value is
                            ' shown only when CDec gives more than zero. For example, B07 "" and
                            ' A07 "150" give "150", while A07 0 leaves slot 9 blank.
                            If Len(RsG3.Fields("DB602B07").Value) > 0 Then
                                F7(9) = RsG3.Fields("DB602B07").Value
                            Else
                                If CDec(RsG3.Fields("DB602A07").Value) > 0 Then
                                    F7(9) = RsG3.Fields("DB602A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB602008").Value = True Then
                                F7(10) = RsG3.Fields("DB602008").Value
                            End If

                            ' Groups 603 to 609 each use eight F7 slots, starting at 11 + 8 ×
                            ' (group − 603). For example, group 605 starts at 27. Within a group
                            ' the slots are boxes F, A and D, then fields 004, 005 and 006, then
                            ' B07 or A07, then the 008 flag.
                            Select Case RsG3.Fields("DB603001").Value & ""
                                Case "F"
                                    F7(11) = "X"
                                Case "A"
                                    F7(12) = "X"
                                Case "D"
                                    F7(13) = "X"
                            End Select

                            F7(14) = RsG3.Fields("DB603004").Value
                            F7(15) = RsG3.Fields("DB603005").Value
                            F7(16) = RsG3.Fields("DB603006").Value

                            If Len(RsG3.Fields("DB603B07").Value) > 0 Then
                                F7(17) = RsG3.Fields("DB603B07").Value
                            Else
                                If CDec(RsG3.Fields("DB603A07").Value) > 0 Then
                                    F7(17) = RsG3.Fields("DB603A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB603008").Value = True Then
                                F7(18) = RsG3.Fields("DB603008").Value
                            End If

                            Select Case RsG3.Fields("DB604001").Value & ""
                                Case "F"
                                    F7(19) = "X"
                                Case "A"
                                    F7(20) = "X"
                                Case "D"
                                    F7(21) = "X"
                            End Select

                            F7(22) = RsG3.Fields("DB604004").Value
                            F7(23) = RsG3.Fields("DB604005").Value
                            F7(24) = RsG3.Fields("DB604006").Value

                            If Len(RsG3.Fields("DB604B07").Value) > 0 Then
                                F7(25) = RsG3.Fields("DB604B07").Value
                            Else
                                If CDec(RsG3.Fields("DB604A07").Value) > 0 Then
                                    F7(25) = RsG3.Fields("DB604A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB604008").Value = True Then
                                F7(26) = RsG3.Fields("DB604008").Value
                            End If

                            Select Case RsG3.Fields("DB605001").Value & ""
                                Case "F"
                                    F7(27) = "X"
                                Case "A"
                                    F7(28) = "X"
                                Case "D"
                                    F7(29) = "X"
                            End Select

                            F7(30) = RsG3.Fields("DB605004").Value
                            F7(31) = RsG3.Fields("DB605005").Value
                            F7(32) = RsG3.Fields("DB605006").Value

                            If Len(RsG3.Fields("DB605B07").Value) > 0 Then
                                F7(33) = RsG3.Fields("DB605B07").Value
                            Else
                                If CDec(RsG3.Fields("DB605A07").Value) > 0 Then
                                    F7(33) = RsG3.Fields("DB605A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB605008").Value = True Then
                                F7(34) = RsG3.Fields("DB605008").Value
                            End If

                            Select Case RsG3.Fields("DB606001").Value & ""
                                Case "F"
                                    F7(35) = "X"
                                Case "A"
                                    F7(36) = "X"
                                Case "D"
                                    F7(37) = "X"
                            End Select

                            F7(38) = RsG3.Fields("DB606004").Value
                            F7(39) = RsG3.Fields("DB606005").Value
                            F7(40) = RsG3.Fields("DB606006").Value

                            If Len(RsG3.Fields("DB606B07").Value) > 0 Then
                                F7(41) = RsG3.Fields("DB606B07").Value
                            Else
                                If CDec(RsG3.Fields("DB606A07").Value) > 0 Then
                                    F7(41) = RsG3.Fields("DB606A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB606008").Value = True Then
                                F7(42) = RsG3.Fields("DB606008").Value
                            End If

                            Select Case RsG3.Fields("DB607001").Value & ""
                                Case "F"
                                    F7(43) = "X"
                                Case "A"
                                    F7(44) = "X"
                                Case "D"
                                    F7(45) = "X"
                            End Select

                            F7(46) = RsG3.Fields("DB607004").Value
                            F7(47) = RsG3.Fields("DB607005").Value
                            F7(48) = RsG3.Fields("DB607006").Value

                            If Len(RsG3.Fields("DB607B07").Value) > 0 Then
                                F7(49) = RsG3.Fields("DB607B07").Value
                            Else
                                If CDec(RsG3.Fields("DB607A07").Value) > 0 Then
                                    F7(49) = RsG3.Fields("DB607A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB607008").Value = True Then
                                F7(50) = RsG3.Fields("DB607008").Value
                            End If

                            Select Case RsG3.Fields("DB608001").Value & ""
                                Case "F"
                                    F7(51) = "X"
                                Case "A"
                                    F7(52) = "X"
                                Case "D"
                                    F7(53) = "X"
                            End Select

                            F7(54) = RsG3.Fields("DB608004").Value
                            F7(55) = RsG3.Fields("DB608005").Value
                            F7(56) = RsG3.Fields("DB608006").Value

                            If Len(RsG3.Fields("DB608B07").Value) > 0 Then
                                F7(57) = RsG3.Fields("DB608B07").Value
                            Else
                                If CDec(RsG3.Fields("DB608A07").Value) > 0 Then
                                    F7(57) = RsG3.Fields("DB608A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB608008").Value = True Then
                                F7(58) = RsG3.Fields("DB608008").Value
                            End If

                            Select Case RsG3.Fields("DB609001").Value & ""
                                Case "F"
                                    F7(59) = "X"
                                Case "A"
                                    F7(60) = "X"
                                Case "D"
                                    F7(61) = "X"
                            End Select

                            F7(62) = RsG3.Fields("DB609004").Value
                            F7(63) = RsG3.Fields("DB609005").Value
                            F7(64) = RsG3.Fields("DB609006").Value

                            If Len(RsG3.Fields("DB609B07").Value) > 0 Then
                                F7(65) = RsG3.Fields("DB609B07").Value
                            Else
                                If CDec(RsG3.Fields("DB609A07").Value) > 0 Then
                                    F7(65) = RsG3.Fields("DB609A07").Value
                                End If
                            End If

                            If RsG3.Fields("DB609008").Value = True Then
                                F7(66) = RsG3.Fields("DB609008").Value
                            End If

                            ' Slot 67, the last one in F7, takes DB610001 unconditionally.
                            F7(67) = RsG3.Fields("DB610001").Value

                            ' These ranges, 701 to 713 and 741 to 746, are the highest slots
                            ' filled in F8.
                            For Campo = 701 To 713
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            For Campo = 741 To 746
                                F8(Campo) = RsG3.Fields("DB001" & Format$(Campo, "000")).Value
                            Next Campo

                            Dim NumeroCampo As Integer
                            ' CreaFoglio7 receives F8 first and F7 last, with the same
                            ' progressive, module and code as the other module pages.
                            CreaFoglio7(F8, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value, F7)

                            ' The Do loop runs for NumeroCampo 1 through 54, because it stops as
                            ' soon as the counter reaches 55. Slot n reads field DC001 followed by
                            ' n written with three digits.
                            NumeroCampo = 1
                            Do
                                ' Slot 13 joins DC001A13 and DC001B13 without any separator. For
                                ' example, "AB" and "12" give "AB12".
                                If NumeroCampo = 13 Then
                                    F9(NumeroCampo) = RsG3.Fields("DC001A13").Value & RsG3.Fields("DC001B13").Value
                                Else
                                    F9(NumeroCampo) = RsG3.Fields("DC001" & Format$(NumeroCampo, "000")).Value
                                End If
                                NumeroCampo = NumeroCampo + 1
                            Loop Until NumeroCampo = 55

                            ' Slots 55 to 60 and 71 to 76 come from the same row. Slots 61 to 70
                            ' stay blank.
                            For ie As Integer = 55 To 60
                                F9(ie) = RsG3.Fields("DC001" & Format$(ie, "000")).Value
                            Next ie
                            For ie As Integer = 71 To 76
                                F9(ie) = RsG3.Fields("DC001" & Format$(ie, "000")).Value
                            Next ie


                            ' Slot 8 is trimmed and then spread over twelve boxes. Each position
                            ' holding anything other than "0" becomes "X". For example, "101"
                            ' gives X, blank, X, followed by nine blanks. F9(8) itself stays
                            ' trimmed when F9 goes to CreaFoglio8.
                            F9(8) = Trim(F9(8))
                            For a As Integer = 1 To 12
                                ' Past the end of a shorter string Mid returns "", which leaves
                                ' the box blank as "0" does.
                                F81(a) = Mid(F9(8), a, 1)
                                If F81(a) = "0" Or F81(a) = "" Then
                                    F81(a) = ""
                                Else
                                    F81(a) = "X"
                                End If
                            Next a

                            ' Slots 36, 38, 42 and 48 go through the same twelve-box conversion
                            ' into F82, F83, F84 and F85.
                            F9(36) = Trim(F9(36))
                            For a As Integer = 1 To 12
                                F82(a) = Mid(F9(36), a, 1)
                                If F82(a) = "0" Or F82(a) = "" Then
                                    F82(a) = ""
                                Else
                                    F82(a) = "X"
                                End If
                            Next a
                            F9(38) = Trim(F9(38))
                            For a As Integer = 1 To 12
                                F83(a) = Mid(F9(38), a, 1)
                                If F83(a) = "0" Or F83(a) = "" Then
                                    F83(a) = ""
                                Else
                                    F83(a) = "X"
                                End If
                            Next a
                            F9(42) = Trim(F9(42))
                            For a As Integer = 1 To 12
                                F84(a) = Mid(F9(42), a, 1)
                                If F84(a) = "0" Or F84(a) = "" Then
                                    F84(a) = ""
                                Else
                                    F84(a) = "X"
                                End If
                            Next a
                            F9(48) = Trim(F9(48))
                            For a As Integer = 1 To 12
                                F85(a) = Mid(F9(48), a, 1)
                                If F85(a) = "0" Or F85(a) = "" Then
                                    F85(a) = ""
                                Else
                                    F85(a) = "X"
                                End If
                            Next a


                            ' CreaFoglio8 receives F9 together with the five box arrays.
                            CreaFoglio8(F9, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value, F81, F82, F83, F84, F85)

                        End If
                        RsG3.Close()
                        RsG3 = Nothing


                        '-------------------------------------------------------------------------------------------------------------
                        '                                         G5
                        '-------------------------------------------------------------------------------------------------------------
                        Dim RsG4 As New ADODB.Recordset
                        ' G3 is matched on ID, company, progressive and module. F10, F11 and F12
                        ' are filled only when a row exists.
                        RsG4.Open("SELECT * FROM G3 WHERE ID=" & IdcSql & " AND CodiceAz='" & CodiceAziendaSql & "' AND PROGRESSIVO=" & RsFD.Fields("PROGRESSIVO").Value & " AND MODULO=" & RsFG1.Fields("MODULO").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If RsG4.EOF = False Then
                            Dim L1 As Integer
                            For Campo = 801 To 819
                                F10(Campo) = RsG4.Fields("DF001" & Format$(Campo, "000")).Value
                            Next Campo
                            ' Slots 820 to 822 each join an A and a B field with a hyphen, in the
                            ' same way as F6(489).
                            F10(820) = RsG4.Fields("DF001A20").Value & "-" & RsG4.Fields("DF001B20").Value
                            F10(821) = RsG4.Fields("DF001A21").Value & "-" & RsG4.Fields("DF001B21").Value
                            F10(822) = RsG4.Fields("DF001A22").Value & "-" & RsG4.Fields("DF001B22").Value

                            For Campo = 823 To 834
                                F10(Campo) = RsG4.Fields("DF001" & Format$(Campo, "000")).Value
                            Next Campo

                            F10(835) = RsG4.Fields("DF001A35").Value & "-" & RsG4.Fields("DF001B35").Value
                            F10(836) = RsG4.Fields("DF001A36").Value & "-" & RsG4.Fields("DF001B36").Value
                            F10(837) = RsG4.Fields("DF001A37").Value & "-" & RsG4.Fields("DF001B37").Value

                            For Campo = 838 To 853
                                F10(Campo) = RsG4.Fields("DF001" & Format$(Campo, "000")).Value
                            Next Campo

                            F10(854) = RsG4.Fields("DF001854").Value
                            F10(855) = RsG4.Fields("DF001855").Value
                            F10(856) = RsG4.Fields("DF001856").Value
                            F10(857) = RsG4.Fields("DF001A57").Value & "-" & RsG4.Fields("DF001B57").Value
                            F10(858) = RsG4.Fields("DF001A58").Value & "-" & RsG4.Fields("DF001B58").Value
                            F10(859) = RsG4.Fields("DF001A59").Value & "-" & RsG4.Fields("DF001B59").Value

                            For Campo = 860 To 874
                                F10(Campo) = RsG4.Fields("DF001" & Format$(Campo, "000")).Value
                            Next Campo
                            F10(875) = RsG4.Fields("DF001A75").Value & "-" & RsG4.Fields("DF001B75").Value

                            For Campo = 876 To 882
                                F10(Campo) = RsG4.Fields("DF001" & Format$(Campo, "000")).Value
                            Next Campo
                            F10(883) = RsG4.Fields("DF001A83").Value & "-" & RsG4.Fields("DF001B83").Value

                            For Campo = 884 To 893
                                F10(Campo) = RsG4.Fields("DF001" & Format$(Campo, "000")).Value
                            Next Campo

                            ' L1 steps through F11 one slot at a time from 894. 894 and 895 are
                            ' single fields, 896 and 897 are joined A/B pairs, and 898 through 911
                            ' are single fields, so each slot n holds field DF001 followed by n.
                            L1 = 894
                            F11(L1) = RsG4.Fields("DF001894").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001895").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001A96").Value & "-" & RsG4.Fields("DF001B96").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001A97").Value & "-" & RsG4.Fields("DF001B97").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001898").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001899").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001900").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001901").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001902").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001903").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001904").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001905").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001906").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001907").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001908").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001909").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001910").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001911").Value
                            L1 = L1 + 1
                            ' The counter jumps to 914, so slots 912 and 913 stay blank. It then
                            ' fills 914 to 916.
                            L1 = 914
                            F11(L1) = RsG4.Fields("DF001914").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001915").Value
                            L1 = L1 + 1
                            F11(L1) = RsG4.Fields("DF001916").Value
                            L1 = L1 + 1
                            ' After 916 it jumps to 920, leaving 917 to 919 blank. 920 is the last
                            ' slot filled in F11.
                            L1 = 920
                            F11(L1) = RsG4.Fields("DF001920").Value
                            L1 = L1 + 1

                            ' F12 is filled in slots 1 to 46 from DN001001 through DN001046 in
                            ' order. Slots 47 and 48 stay blank.
                            L1 = 1
                            F12(L1) = RsG4.Fields("DN001001").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001002").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001003").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001004").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001005").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001006").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001007").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001008").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001009").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001010").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001011").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001012").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001013").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001014").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001015").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001016").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001017").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001018").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001019").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001020").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001021").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001022").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001023").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001024").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001025").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001026").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001027").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001028").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001029").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001030").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001031").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001032").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001033").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001034").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001035").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001036").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001037").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001038").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001039").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001040").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001041").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001042").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001043").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001044").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001045").Value
                            L1 = L1 + 1
                            F12(L1) = RsG4.Fields("DN001046").Value
                            L1 = L1 + 1


                        End If


                        RsG4.Close()
                        RsG4 = Nothing


                        ' These three sheets are built for every module. When no G3 row was found,
                        ' they receive the arrays as they were blanked before the G2 read.
                        CreaFoglio9(F10, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value)
                        CreaFoglio10(F11, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value)
                        CreaFoglio11(F12, RsFG1.Fields("PROGRESSIVO").Value, RsFG1.Fields("MODULO").Value, RsFD.Fields("CF").Value)


                        ' Moves to this recipient's next module. The loop ends at EOF, and only
                        ' then are the H and L rows read.
                        RsFG1.MoveNext()
                    Loop
                    RsFG1.Close()
                    RsFG1 = Nothing
                    '-------------------------------------------------------------------------------------------------------------
                    '                                         H
                    '-------------------------------------------------------------------------------------------------------------
                    RsFH = New ADODB.Recordset
                    ' H rows are read per recipient in MODULO order, independently of the G1
                    ' modules. Each row produces one sheet.
                    RsFH.Open("SELECT * FROM H WHERE ID=" & IdcSql & " AND CodiceAz='" & CodiceAziendaSql & "' AND PROGRESSIVO=" & RsFD.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do Until RsFH.EOF


                        ' f14 is blanked from index 1, the first slot it uses, for each H row.
                        SvuotaCampi(f14, 1, f14.Length)

                        Dim ia As Integer
                        ' The ia counter fills slot n from field AU001 followed by n. The runs are
                        ' 1 to 21, 29 to 30, 32 to 39, 41 to 42, 52 to 62, 71 to 73, 101 to 108
                        ' and 131 to 138. Every slot in between stays blank.
                        ia = 1
                        f14(ia) = RsFH.Fields("AU001001").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001002").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001003").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001004").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001005").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001006").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001007").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001008").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001009").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001010").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001011").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001012").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001013").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001014").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001015").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001016").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001017").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001018").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001019").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001020").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001021").Value
                        ia = ia + 1
                        ' Each reassignment of ia skips a gap. After 21, for example, slots 22 to
                        ' 28 are never written.
                        ia = 29
                        f14(ia) = RsFH.Fields("AU001029").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001030").Value
                        ia = ia + 1
                        ia = 32
                        f14(ia) = RsFH.Fields("AU001032").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001033").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001034").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001035").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001036").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001037").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001038").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001039").Value
                        ia = ia + 1
                        ia = 41
                        f14(ia) = RsFH.Fields("AU001041").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001042").Value
                        ia = ia + 1
                        ia = 52
                        f14(ia) = RsFH.Fields("AU001052").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001053").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001054").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001055").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001056").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001057").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001058").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001059").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001060").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001061").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001062").Value
                        ia = ia + 1
                        ia = 71
                        f14(ia) = RsFH.Fields("AU001071").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001072").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001073").Value
                        ia = ia + 1
                        ia = 101
                        f14(ia) = RsFH.Fields("AU001101").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001102").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001103").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001104").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001105").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001106").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001107").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001108").Value
                        ia = ia + 1
                        ia = 131
                        f14(ia) = RsFH.Fields("AU001131").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001132").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001133").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001134").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001135").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001136").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001137").Value
                        ia = ia + 1
                        f14(ia) = RsFH.Fields("AU001138").Value
                        ia = ia + 1

                        ' The H sheet takes PROGRESSIVO and MODULO from the H row itself, and the
                        ' code from the recipient.
                        CreaFoglio12(f14, RsFH.Fields("PROGRESSIVO").Value, RsFH.Fields("MODULO").Value, RsFD.Fields("CF").Value)

                        RsFH.MoveNext()


                    Loop
                    RsFH.Close()
                    RsFH = Nothing

                    '-------------------------------------------------------------------------------------------------------------
                    '                                         L
                    '-------------------------------------------------------------------------------------------------------------
                    RsFL = New ADODB.Recordset
                    ' L rows are read per recipient in MODULO order, one sheet per row, after all
                    ' the H sheets.
                    RsFL.Open("SELECT * FROM L WHERE ID=" & IdcSql & " AND CodiceAz='" & CodiceAziendaSql & "' AND PROGRESSIVO=" & RsFD.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do Until RsFL.EOF

                        ' F13 uses five runs of sixteen slots (1, 101, 201, 301 and 401 onward),
                        ' filled from LB001 fields with the same number.
                        SvuotaCampi(F13, 1, F13.Length)
                        For i2 As Integer = 1 To 16
                            F13(i2) = RsFL.Fields("LB001" & Format$(i2, "000")).Value
                        Next i2

                        For i2 As Integer = 101 To 116
                            F13(i2) = RsFL.Fields("LB001" & Format$(i2, "000")).Value
                        Next i2
                        For i2 As Integer = 201 To 216
                            F13(i2) = RsFL.Fields("LB001" & Format$(i2, "000")).Value
                        Next i2
                        For i2 As Integer = 301 To 316
                            F13(i2) = RsFL.Fields("LB001" & Format$(i2, "000")).Value
                        Next i2
                        For i2 As Integer = 301 To 316
                            F13(i2) = RsFL.Fields("LB001" & Format$(i2, "000")).Value
                        Next i2
                        For i2 As Integer = 401 To 416
                            F13(i2) = RsFL.Fields("LB001" & Format$(i2, "000")).Value
                        Next i2


                        ' Each L row produces one sheet, built with its own PROGRESSIVO and
                        ' MODULO.
                        CreaFoglio13(F13, RsFL.Fields("PROGRESSIVO").Value, RsFL.Fields("MODULO").Value, RsFD.Fields("CF").Value)
                        RsFL.MoveNext()

                    Loop
                    RsFL.Close()
                    RsFL = Nothing

                    ' Advances to the next recipient. The order follows the ORDER BY column chosen
                    ' at the start.
                    RsFD.MoveNext()
                Loop
                RsFD.Close()
                RsFD = Nothing
            End If
        End If

        ' This close runs on every normal exit, including when ControllaEsistenzaModelli returned
        ' False. A later call opens Base again through ApriDataBase.
        Base.Close()
        Base = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Function

errori:

        ' GestioneERRORE gets the error number and description. Any answer other than "N" resumes
        ' at the statement after the one that failed, so a single bad field only leaves its slot
        ' unchanged and the print continues.
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - Compare", False) <> "N" Then
            Resume Next
        End If

        ' When the handler returns "N", the wait cursor is reset and the function stops where it
        ' is. Base is not closed on this path.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Function
    End Function

End Class
