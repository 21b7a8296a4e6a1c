' Prepares the import form when it opens and makes sure the supplier links the import relies on
' exist. The Load handler resets the per-session arrays and reads the company code from the ini
' file and its VAT number from SOCIETA. It then reads the FTP settings and calls
' VerificaTracciatiCliFor before building the client/supplier combo, because that combo only lists
' parties joined to TAB_TRA_CLIFOR. Each query goes through CreaRsAdo and is read back from the
' shared dtAdo table, so each result is consumed before the next query refills it. Finally it
' lists the .xml and .pdf files of the local download folder and sets the remote FTP path.
Imports System.IO
Imports System.Xml
Imports valvaNor.Globale

Partial Public Class FrmImport
    Inherits System.Windows.Forms.Form

    Private Sub FrmImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ScriviLOG("Apertura FrmImport", LogMSG)

        ' Arrays with upper bound -1 are empty, so the file list and form-hash list start with no
        ' entries at every opening.
        ReDim vgblFileInCorso(-1)
        ReDim vgblHashForm(-1)

        bPremutoCtrlForm = False
        bSalta = True
        sToken = ""

        '22-07-2020 aggiungi le informazioni con numero di Versione
        Me.Text += "   (Vers. " & Application.ProductVersion & ")"

        stipoImport = sGblCommarea

        sCodSocieta = GetMyIni("MAIN", "SOCIETA")

        ' Per-user scratch folder under the profile, created the first time it is missing.
        sPathScarico = Environ("USERPROFILE") & "\SpTmp"
        If Dir(sPathScarico, FileAttribute.Directory) = "" Then
            Directory.CreateDirectory(sPathScarico)
        End If

        ssql = "SELECT * FROM SOCIETA  "
        ssql = ssql & " WHERE SOCIETA = " & T2DB(sCodSocieta)
        CreaRsAdo(ssql, 1, False)
        ' If the company row is missing, sPartIvaSoc keeps whatever value it already had. When
        ' PARTIVA is blank, the fiscal code is used instead, and this value later names the remote
        ' FTP folder.
        If dtAdo.Rows.Count > 0 Then
            sPartIvaSoc = DBT2T(dtAdo, 0, "PARTIVA")
            If sPartIvaSoc.Trim = "" Then
                sPartIvaSoc = DBT2T(dtAdo, 0, "COD_FIS")
            End If
        End If
        dtAdo.Dispose()

        '   --> Parametri Ftp x uscita
        leggiParametriFtp()
        ' con un server FTP il "Verifica" del cloud (nascosto nella sua scheda) sta accanto ad Archivia
        If sServerFTP <> "" Then
            ' The button is added only when an FTP server is configured. It takes Archivia's
            ' anchor so both move together on resize, and it sits 6 pixels to the left of Archivia
            ' on the same row.
            Me.Controls.Add(C_VerificaFtp)
            C_VerificaFtp.Anchor = c_Archivia.Anchor
            C_VerificaFtp.Location = New Point(c_Archivia.Left - C_VerificaFtp.Width - 6, c_Archivia.Top)
        End If

        ' Must run before the combo queries below, which join TAB_TRA_CLIFOR and would otherwise
        ' miss the links this call inserts.
        VerificaTracciatiCliFor()


        ' vCliForCod and vCliForRsoc are parallel arrays indexed like the combo items, with a C or
        ' F prefix so clients and suppliers share one list. Each row grows the arrays to JJ+1, so
        ' one empty slot always stays at the end: after 3 clients and 2 suppliers, UBound is 5 and
        ' entries 0 to 4 are filled.
        ReDim vCliForCod(0)
        ReDim vCliForRsoc(0)
        JJ = 1
        ssql = "SELECT A.CLIENTE , A.RAG_SOC1,  A.RAG_SOC2 FROM ANAG_CLI AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.CLIENTE = B.CLI_FOR "
        ' Obsolete clients are left out. The supplier query below has no such filter and sorts by
        ' code rather than by name.
        ssql += " WHERE A.OBSOLETO = 0 "
        ssql += " ORDER BY A.RAG_SOC1 "
        CreaRsAdo(ssql, 2, False)
        JJ = 0
        iAdo = 0
        Do While iAdo < dtAdo.Rows.Count
            ReDim Preserve vCliForCod(JJ + 1)
            ReDim Preserve vCliForRsoc(JJ + 1)
            vCliForCod(JJ) = "C" & dbN2T(dtAdo, iAdo, "CLIENTE", "0")
            vCliForRsoc(JJ) = DBT2T(dtAdo, iAdo, "RAG_SOC1") & " " & DBT2T(dtAdo, iAdo, "RAG_SOC2")
            JJ = JJ + 1
            iAdo = iAdo + 1
        Loop
        ssql = "SELECT A.FORNITORE , A.RAG_SOC1 , A.RAG_SOC2 FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
        ssql += " ORDER BY A.FORNITORE "
        CreaRsAdo(ssql, 2, False)
        iAdo = 0
        Do While iAdo < dtAdo.Rows.Count
            ReDim Preserve vCliForCod(JJ + 1)
            ReDim Preserve vCliForRsoc(JJ + 1)
            vCliForCod(JJ) = "F" & dbN2T(dtAdo, iAdo, "FORNITORE", "0")
            vCliForRsoc(JJ) = DBT2T(dtAdo, iAdo, "RAG_SOC1") & " " & DBT2T(dtAdo, iAdo, "RAG_SOC2")
            JJ = JJ + 1
            iAdo = iAdo + 1
        Loop
        JJ = 0
        cmbCliFor.Items.Clear()
        ' Stopping before UBound skips the spare trailing slot. With no rows at all, UBound is 0
        ' and the combo stays empty.
        Do While JJ < UBound(vCliForCod)
            If Mid(vCliForCod(JJ), 1, 1) = "C" Then
                cmbCliFor.Items.Add("CLIENTE: " & vCliForRsoc(JJ))
            Else
                cmbCliFor.Items.Add("FORNITORE: " & vCliForRsoc(JJ))
            End If
            JJ = JJ + 1
        Loop

        ' CARICO I FILE PROVENIENTI DALLA SOTTOCARTELLA "locale"

        sPathUser = Environ("USERPROFILE")

        ' Same per-user folder as sPathScarico, since Windows paths ignore case, so this check
        ' normally finds it already created.
        sPathUserTMP = sPathUser & "\SpTMP"
        If Dir(sPathUserTMP, FileAttribute.Directory) = "" Then
            MkDir(sPathUserTMP)
        End If

        ' The local folder comes from the IMPORT_DDTACQ parameter. When it is blank, an IMPORTDDT
        ' folder beside the executable is created, shown and saved back as the parameter, so later
        ' openings read it directly.
        TxtPathLocale.Text = valvaNor.Globale.LeggiParametro("IMPORT_DDTACQ", "PATH_SCARICO_FILE")
        If Trim(TxtPathLocale.Text) = "" Then

            If Dir(Application.StartupPath & "\IMPORTDDT", FileAttribute.Directory) = "" Then
                MkDir(Application.StartupPath & "\IMPORTDDT")
            End If
            TxtPathLocale.Text = Application.StartupPath & "\IMPORTDDT"

            ' --> Scrivo il parametro nel db direttamente 
            valvaNor.Globale.ScriviParametro("IMPORT_DDTACQ", "PATH_SCARICO_FILE", TxtPathLocale.Text, "")

        End If

        sPathOrig = Trim(TxtPathLocale.Text)

        Dim sFiles() As String
        sPathFileTemp = TxtPathLocale.Text
        Dim objCol As New System.Collections.Generic.List(Of String)
        objCol.Clear()
        ReDim sFiles(-1)
        ' If the folder does not exist, the array stays empty and nothing is added. XML files are
        ' collected before PDF files, so the list given to CaricaElencoFile holds them in that
        ' order.
        If Dir(sPathFileTemp, vbDirectory) <> "" Then
            sFiles = Directory.GetFiles(sPathFileTemp, "*.xml")
        End If
        For i As Integer = 0 To sFiles.Count - 1
            objCol.Add(sFiles(i))
        Next
        ReDim sFiles(-1)
        If Dir(sPathFileTemp, vbDirectory) <> "" Then
            sFiles = Directory.GetFiles(sPathFileTemp, "*.pdf")
        End If
        For i As Integer = 0 To sFiles.Count - 1
            objCol.Add(sFiles(i))
        Next
        CaricaElencoFile(objCol, "LOCAL")
        lblAzione.Text = "Selezionare il documento da importare e quindi premere il pulsante Importa qui a destra "

        ' Remote path is the configured B2B root, then the company VAT number (or fiscal code),
        ' then a slash: root /b2b/ and number 123 give /b2b/123/.
        txtPathFtp.Text = sPathB2B & sPartIvaSoc & "/"

    End Sub

    ' parametri FTP dell'ini, come in frmImpDDT
    Public Sub leggiParametriFtp()
        ' Load checks sServerFTP after this call to decide whether the FTP Verifica button is
        ' shown.
        LeggiParametriFtpIni(sServerFTP, sUteFTP, sPwdFTP, sPwdCryptFTP, sUsePassive, sPathB2B)
    End Sub

    ''' <summary>
    ''' Ensures each of eight import codes is linked in TAB_TRA_CLIFOR to a supplier found by a
    ''' fixed VAT number. Every block repeats one pattern: if no row exists for the code, DbTrIni(2)
    ''' opens a transaction, ANAG_FOR is searched by VAT number, and the link is inserted. Existing
    ''' rows are never changed, so after the first successful run each block only does the read. If
    ''' the supplier is not registered, the transaction commits with nothing written and the check
    ''' repeats at the next opening.
    ''' </summary>
    Public Sub VerificaTracciatiCliFor()

        Dim nCliFor As Long

        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("BSDDT")
        CreaRsAdo(ssql, 2, False)
        ' dtAdo is disposed before the supplier lookup refills it.
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("01786630044")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ' nCliFor is numeric, so it is appended unquoted, while the code string goes
                ' through T2DB as in the queries.
                ssql = ssql & nCliFor & ", " & T2DB("BSDDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If


        ' Each block has its own transaction, so a missing supplier for one code does not stop the
        ' links for the others.
        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("IDGDDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("00582110045")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("IDGDDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If


        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("EG01DDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("00526610019")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("EG01DDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If

        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("DEMODDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("01743040063")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("DEMODDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If


        ' Same check for COMODDT; only the code and the VAT number differ from the blocks above.
        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("COMODDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("00123060030")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("COMODDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If

        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("SACCHIDDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("00689730133")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("SACCHIDDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If

        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("EMMEPIDDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("00607500048")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("EMMEPIDDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            dtAdo.Dispose()
        End If

        ' Last code checked; a new code needs a whole block like this one with its own code and
        ' VAT number.
        ssql = "SELECT * FROM TAB_TRA_CLIFOR WHERE COD_TRA = " & T2DB("IDRODDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count = 0 Then
            dtAdo.Dispose()
            DbTrIni(2)
            ssql = "SELECT FORNITORE FROM ANAG_FOR WHERE PART_IVA = " & T2DB("00539530048")
            CreaRsAdo(ssql, 2, False)
            If dtAdo.Rows.Count <> 0 Then
                nCliFor = dbN2N(dtAdo, 0, "FORNITORE")
                ssql = "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES ("
                ssql = ssql & nCliFor & ", " & T2DB("IDRODDT") & ")"
                DbAgg(ssql, 2)
            End If
            dtAdo.Dispose()
            DbTrCommit(2)
        Else
            ' Nothing else closes dtAdo here, so every branch disposes it before the method ends.
            dtAdo.Dispose()
        End If


    End Sub

End Class
