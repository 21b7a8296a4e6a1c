' Imports a delivery note, held in the grid dgDDT and the table dtDDT, into the purchase DDT
' tables inside one database transaction, then archives the source file. c_Import_Click first
' checks the document type and each row's brand and article fields. It then asks for confirmation,
' draws the DDT number and writes the header to BOLLET_A. Every row is written to BOLLED_A and
' BOLLED_A_MOVMAG; a row that has brand and article and is not marked sC_Scarta also gets a MOVMAG
' movement, a TAB_MARCHE brand and an ARTICOLI article when missing, and an ARTICOLI stock and
' cost update. A failed write jumps to Err_Rollback; after commit the file is moved locally or on
' FTP according to sModalita, using shared state such as sSQL, drDDT, dtAdo, SqlCode, nFornitore,
' sNomeFile and sCodTra.
Imports valvaNor.Globale
Imports valvaNor.Utilities

Partial Public Class frmImpDDT
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Validation, confirmation, numbering, database writes and file archiving run in this order;
    ''' the database is touched only after the checks pass and the user confirms.
    ''' </summary>
    Private Sub c_Import_Click(sender As Object, e As EventArgs) Handles c_Import.Click
        Dim sAnno As String
        Dim nDDT As String
        Dim sAnnoNRemov As String
        Dim sDeciPrezzo As String
        Dim sDeciSdt As String
        Dim nNumRigheDDT As Int32
        Dim nrRiga As String
        Dim nEsistenza As Decimal
        Dim nDisponibile As Decimal
        Dim nQta As Decimal
        Dim sTipo As String
        Dim nLenTipoDoc As Short
        Dim nRowsAgg As Short
        Dim nArtInsert As Short
        Dim nArtUpdate As Short
        Dim nAliq As Decimal
        Dim nPrListinoIvato As Decimal
        Dim sCodBarSt As String
        Dim sEAN128 As String
        Dim sCodBarEy As String
        Dim sUnMis As String
        Dim sPr As Decimal
        Dim nPrezzo As Decimal
        Dim nSc1 As Decimal
        Dim nSc2 As Decimal
        Dim nSc3 As Decimal
        Dim nPrListino As Decimal


        ' InpErr blocks the import; InpErrA, once set by a bad row, stops further row text from
        ' being appended, so the message describes only the first bad row, while every bad row's
        ' cells still turn LightCoral.
        Dim InpErr As Boolean = False
        Dim InpErrA As Boolean = False
        Dim InpErrARTI As Boolean = False
        Dim sErrMsg As String = ""
        Dim sErrMsgRiga As Object = ""


        Dim nCausaleMag As String
        Dim nCausaleTrasp As String

        ' controllo che le marche siano valorizzate

        If cmbTipoDDT.Text = "" Then
            ' The type is required because its code, the text before the hyphen, becomes
            ' TIPO_BOLLA in the header.
            cmbTipoDDT.BackColor = Color.LightCoral
            sErrMsg = sErrMsg & "Selezionare un tipo DDT" & vbCrLf
            InpErr = True
        End If

        ' dgDDT is indexed with dtDDT row numbers, so the grid must show the table rows in the
        ' same order and count; the import loop below relies on the same alignment.
        For ii = 0 To dtDDT.Rows.Count - 1
            ' Rows marked sC_codEsist must name an existing article, so only brand and article
            ' codes are required here; their descriptions are not checked.
            If dgDDT.Rows(ii).Cells("Azione").Value = sC_codEsist Then
                Dim sMarcaX As String = dgDDT.Rows(ii).Cells("MarcaART").Value
                Dim sArtX As String = dgDDT.Rows(ii).Cells("ArticoloART").Value
                If sMarcaX = "" Or sArtX = "" Then
                    dgDDT.Rows(ii).Cells("MarcaART").Style.BackColor = Color.LightCoral
                    dgDDT.Rows(ii).Cells("ArticoloART").Style.BackColor = Color.LightCoral
                    If Not InpErrA Then
                        If sErrMsgRiga = "" Then
                            sErrMsgRiga = sErrMsgRiga & "Marche o Articoli non valorizzati "
                        Else
                            sErrMsgRiga = sErrMsgRiga & ", Marche o Articoli non valorizzati "
                        End If
                    End If
                    InpErr = True
                    InpErrA = True
                End If
            End If
            ' Rows marked sC_Inse will create brand and article, so codes and both descriptions
            ' are needed; later clauses are joined with a comma, e.g. missing brand description
            ' and article give "Valorizzare la descrizione della Marca , l'Articolo ".
            If dgDDT.Rows(ii).Cells("Azione").Value = sC_Inse Then
                If dgDDT.Rows(ii).Cells("MarcaART").Value = "" Then
                    dgDDT.Rows(ii).Cells("MarcaART").Style.BackColor = Color.LightCoral
                    If Not InpErrA Then
                        sErrMsgRiga = sErrMsgRiga & "Valorizzare la Marca "
                    End If
                    InpErrARTI = True
                End If
                If dgDDT.Rows(ii).Cells("DescMarcaART").Value = "" Then
                    dgDDT.Rows(ii).Cells("DescMarcaART").Style.BackColor = Color.LightCoral
                    If Not InpErrA Then
                        If sErrMsgRiga = "" Then
                            sErrMsgRiga = sErrMsgRiga & "Valorizzare la descrizione della Marca "
                        Else
                            sErrMsgRiga = sErrMsgRiga & ", la descrizione della Marca "
                        End If
                    End If
                    InpErrARTI = True
                End If
                If dgDDT.Rows(ii).Cells("ArticoloART").Value = "" Then
                    dgDDT.Rows(ii).Cells("ArticoloART").Style.BackColor = Color.LightCoral
                    If Not InpErrA Then
                        If sErrMsgRiga = "" Then
                            sErrMsgRiga = sErrMsgRiga & "Valorizzare l'Articolo "
                        Else
                            sErrMsgRiga = sErrMsgRiga & ", l'Articolo "
                        End If
                    End If
                    InpErrARTI = True
                End If
                If dgDDT.Rows(ii).Cells("DescArtART").Value = "" Then
                    dgDDT.Rows(ii).Cells("DescArtART").Style.BackColor = Color.LightCoral
                    If Not InpErrA Then
                        If sErrMsgRiga = "" Then
                            sErrMsgRiga = sErrMsgRiga & "Valorizzare la descrizione dell'Articolo "
                        Else
                            sErrMsgRiga = sErrMsgRiga & ", la descrizione dell'Articolo "
                        End If
                    End If
                    InpErrARTI = True
                End If
                ' Rolls the per-field checks of an insert row up into the flags that block the
                ' import and mute further row text.
                If InpErrARTI Then
                    InpErr = True
                    InpErrA = True
                End If
            End If
        Next
        ' Row problems follow the document-type message, which already ends with a line break.
        sErrMsg = sErrMsg & sErrMsgRiga


        ' Validation runs before any transaction or numbering, so leaving here writes nothing and
        ' leaves the source file untouched.
        If InpErr Then
            MsgBox("Attenzione," & vbCr & sErrMsg, vbExclamation, Me.Text)
            Exit Sub
        End If

        ' A No answer aborts before any numerator is drawn, so cancelling uses up no document
        ' number.
        If MsgBox("Confermi l'importazione del DDT?", vbQuestion + vbYesNo, Me.Text) = vbNo Then
            Exit Sub
        End If

        Dim sAggiornaListini As String
        ' SI is tested at the article update: only then are existing articles' list prices
        ' overwritten; new articles get PREZZO_LIST regardless of this choice.
        If k_aggiornaPrList.Checked = True Then
            sAggiornaListini = "SI"
        Else
            sAggiornaListini = "NO"
        End If


        ' determina il tipo di documento
        nLenTipoDoc = InStr(cmbTipoDDT.Text, "-", CompareMethod.Text)
        ' Takes the text before the first hyphen as the type code, e.g. "AB - description": InStr
        ' returns 4, Mid(1, 3) gives "AB ", Trim gives "AB"; the text must contain a hyphen, since
        ' with none InStr returns 0 and Mid is given length -1, which raises an exception.
        sTipo = Trim(Mid(cmbTipoDDT.Text, 1, nLenTipoDoc - 1))

        ' The registration year keys both numerators (sAnno & "DDTACQ" for the DDT, sAnno &
        ' "MOVMAG" for movements) and fills every ANNO column written below.
        sAnno = Year(txtDataReg.Text)

        ' When VerificaNumeratoreX reports the DDT numerator for this year as missing,
        ' VerificaNumeratori(sAnno) is called before IncrNumAdo asks for it.
        If Not VerificaNumeratoreX(sAnno & "DDTACQ", "Ddt acquisto") Then
            VerificaNumeratori(sAnno)
        End If

        ' Starts the transaction on connection index 2, the index every DbAgg below passes; the
        ' run ends in DbTrCommit(2) or, through Err_Rollback, DbTrRollback(2), and the DDT number
        ' is drawn only after this point.
        dDbTrIni(2)

        ' incremento numeratore
        nDDT = Str(IncrNumAdo(sAnno & "DDTACQ"))

        ' recupera la causale magazzino
        nCausaleMag = GetMyIni("DDT_ACQUISTO", "CAUSALE_MAGAZZINO")
        ' An empty setting gets C10, which is also written back to the ini so later imports read
        ' it; the transport causale has no default and may be stored empty.
        If nCausaleMag = "" Then
            nCausaleMag = "C10"
            WriMyIni("DDT_ACQUISTO", "CAUSALE_MAGAZZINO", nCausaleMag)
        End If

        ' recupera la causale trasporto
        nCausaleTrasp = GetMyIni("DDT_ACQUISTO", "CAUSALE_TRASPORTO")

        ' imposta le info nella form per il documento generato 
        tsLblFase.Text = "Importazione DDT in corso: sarà crato il DDT acquisto n. " & sAnno & "\" & nDDT



        ' ***
        ' inserisce il documento nel database Bolle
        ' ***

        sSQL = "INSERT INTO BOLLET_A (ANNO, NRO_REG, DATA_REG, MOVIMENTO, TIPO_BOLLA, NRO_DOC, DATA_DOC, FORNITORE, CAUS_MAG, CAUS_TRA ) VALUES ("
        ' nDDT comes from Str, which puts a leading space before a positive number; it is
        ' concatenated as a bare number, as are the movement and row numbers below.
        sSQL = sSQL & T2DB(sAnno) & ", "                ' ANNO
        sSQL = sSQL & nDDT & ", "                       ' NRO_REG
        sSQL = sSQL & D2DB(txtDataReg.Text) & ", "     ' DATA_REG
        sSQL = sSQL & T2DB(sC_MovMagDTA) & ", "         ' MOVIMENTO
        sSQL = sSQL & T2DB(sTipo) & ", "                ' TIPO BOLLA
        sSQL = sSQL & T2DB(txtNumDoc.Text) & ", "                ' NUM_DOC
        sSQL = sSQL & D2DB(txtDataDoc.Text) & ", "              ' DATA_DOC
        ' nFornitore is the document supplier kept in form-level state; it is written unquoted
        ' through Str.
        sSQL = sSQL & Str(nFornitore) & ", "                ' FORNITOREF
        sSQL = sSQL & T2DB(nCausaleMag) & ", "                ' CAUSALE_MAG
        sSQL = sSQL & T2DB(nCausaleTrasp) & ") "                ' CAUSALE_TRAS

        DbAgg(sSQL, 2)

        ' SqlCode is read after each DbAgg; a non-zero code for the header falls into the Else
        ' branch, which holds the Err_Rollback label that every later failure also reaches.
        If SqlCode = 0 Then

            ' Counters for NRIGA within the DDT, rows written, and articles created or updated;
            ' the last three appear in the final status text.
            nNumRigheDDT = 0
            nRowsAgg = 0
            nArtInsert = 0
            nArtUpdate = 0

            ' ***
            ' aggiorna le righe DDT
            ' ***

            For ii = 0 To dtDDT.Rows.Count - 1

                ' drDDT is shared state; the grid's four editable cells are copied into it first
                ' so every insert below uses the user's corrections instead of the table's earlier
                ' values.
                drDDT = dtDDT.Rows(ii)

                ' carica lo stato della griglia nel datatabel
                drDDT.Item("MarcaART") = dgDDT.Rows(ii).Cells("MarcaART").Value
                drDDT.Item("ArticoloART") = dgDDT.Rows(ii).Cells("ArticoloART").Value
                drDDT.Item("DescArtART") = dgDDT.Rows(ii).Cells("DescArtART").Value
                drDDT.Item("DescMarcaART") = dgDDT.Rows(ii).Cells("DescMarcaART").Value

                ' Fills a missing unit discounted price from the line total: Netto 25 and Qta 4
                ' give PrScon 6.25, with decimals taken from Prezzo but never fewer than 2; a zero
                ' quantity leaves PrScon at 0.
                If drDDT("PrScon") = 0 AndAlso drDDT("Netto") <> 0 Then
                    sDeciPrezzo = ControllaDecimali(drDDT.Item("Prezzo"))
                    If Val(sDeciPrezzo) < 2 Then sDeciPrezzo = "2"
                    nQta = TP2N(drDDT("Qta"), "2")
                    If nQta <> 0 Then
                        drDDT("PrScon") = Arr(drDDT("Netto") / nQta, sDeciPrezzo, 5)
                    End If
                End If


                ' movimento di magazzino per l'articolo
                If drDDT("MarcaART") <> "" And drDDT("ArticoloART") <> "" And dgDDT.Rows(ii).Cells("Azione").Value <> sC_Scarta Then

                    ' determina NRO_REG_MovMag
                    sAnnoNRemov = Str(IncrNumAdo(sAnno & "MOVMAG"))

                    ' A movement is written only for rows with both brand and article that are not
                    ' marked sC_Scarta; each takes its own number from the year's MOVMAG
                    ' numerator, and that number also links the DDT row below.
                    sSQL = "INSERT INTO MOVMAG (ANNO, NRO_REG, DATA_REG, MAGAZZINO, MARCA, ARTICOLO, COD_BARRE, CAUSALE, UNITA_MIS , FORNITORE,  "
                    sSQL = sSQL & " ANNO_DDT , NRO_REG_DDT, NRO_DOC_DDT, DATA_REG_DDT, DATA_DOC_DDT, MOVIMENTO_DDT, QUANTITA , PREZZO,  NDEC, SCONTO1, SCONTO2, SCONTO3, TOTALE ,  PR_SCONTATO "
                    sSQL = sSQL & " ) VALUES ( "
                    sSQL = sSQL & T2DB(sAnno) & ", "                                                      ' ANNO 
                    sSQL = sSQL & sAnnoNRemov & ", "                                                    ' NRO_REG
                    sSQL = sSQL & D2DB(txtDataReg.Text) & ", "                                       ' DATA_REG
                    sSQL = sSQL & T2DB(sC_Magazzino00) & ", "                                           ' MAGAZZINO
                    sSQL = sSQL & T2DB(drDDT("MarcaART")) & ", "                                        ' MARCA
                    sSQL = sSQL & T2DB(drDDT("ArticoloART")) & ", "                                     ' ARTICOLO
                    sSQL = sSQL & T2DB(drDDT("CodBarreART")) & ", "                           ' COD_BARRE
                    sSQL = sSQL & T2DB(nCausaleMag) & ", "                                          ' CAUSALE
                    ' The row's unit goes through fTrascodificaUnitaMis; the same call is repeated
                    ' for the DDT row, so movement and DDT line carry the same unit.
                    sUnMis = fTrascodificaUnitaMis(drDDT("UnMis"))
                    sSQL = sSQL & T2DB(sUnMis) & ", "                                               ' UNITA_MIS
                    sSQL = sSQL & Str(nFornitore) & ", "                                                    ' FORNITORE

                    sSQL = sSQL & T2DB(sAnno) & ", "                                                 ' ANNO_DDT
                    sSQL = sSQL & nDDT & ", "                                                       ' NRO_REG_DDT
                    sSQL = sSQL & T2DB(txtNumDoc.Text) & ", "                                              ' NRO_DOC_DDT
                    sSQL = sSQL & D2DB(txtDataReg.Text) & ", "                                             ' DATA_REG_DDT
                    sSQL = sSQL & D2DB(txtDataDoc.Text) & ", "                                             ' DATA_DOC_DDT
                    sSQL = sSQL & T2DB(sC_MovMagDTA) & ", "                                         ' MOVIMENTO_DDT

                    ' Quantity uses a fixed "2" decimals, discounts and total use sC_Deci2, while
                    ' the prices use sDeciPrezzo.
                    sSQL = sSQL & N2DB(TP2N(drDDT("Qta"), "2"), "2") & ", "               ' QUANTITA
                    ' sDeciPrezzo is recomputed from Prezzo for this row; NDEC records it even
                    ' when the Else branch stores PrScon in place of a zero Prezzo.
                    sDeciPrezzo = ControllaDecimali(drDDT.Item("Prezzo"))
                    If Val(sDeciPrezzo) < 2 Then sDeciPrezzo = "2"

                    If drDDT("Prezzo") <> 0 Then
                        sSQL = sSQL & N2DB(TP2N(drDDT("Prezzo"), sDeciPrezzo), sDeciPrezzo) & ", " ' PREZZO
                    Else
                        ' Inserito nel movimento di magazzino Il prezzo a scontare, invece del prezzo se  è a 0. Vedi articolo 0000001193 linea 6.
                        sSQL = sSQL & N2DB(TP2N(drDDT("PrScon"), sDeciPrezzo), sDeciPrezzo) & ", " ' PREZZO
                    End If


                    sSQL = sSQL & T2DB(sDeciPrezzo) & ", "                                          ' NDEC
                    sSQL = sSQL & N2DB(TP2N(drDDT("Sc1"), sC_Deci2), sC_Deci2) & ", "                 ' SCONTO1
                    sSQL = sSQL & N2DB(TP2N(drDDT("Sc2"), sC_Deci2), sC_Deci2) & ", "                 ' SCONTO2
                    sSQL = sSQL & N2DB(TP2N(drDDT("Sc3"), sC_Deci2), sC_Deci2) & ", "                 ' SCONTO3
                    sSQL = sSQL & N2DB(TP2N(drDDT("Netto"), sC_Deci2), sC_Deci2) & ", "                 ' TOTALE
                    sSQL = sSQL & N2DB(TP2N(drDDT("PrScon"), sDeciPrezzo), sDeciPrezzo) & " ) "                 ' PR_SCONTATO
                    DbAgg(sSQL, 2)

                    ' A failed insert jumps to Err_Rollback inside the Else branch, so the header
                    ' and all earlier rows are undone with it.
                    If SqlCode <> 0 Then
                        GoTo Err_Rollback

                    End If

                Else

                    ' Rows without a movement still get a DDT line and an association row, both
                    ' carrying 0 as the movement number.
                    sAnnoNRemov = "0"

                End If ' movimnto di magazzino

                ' NRIGA counts every dtDDT row in order, discarded ones included, so it is the
                ' row's 1-based position; IDRIGA comes from the shared "****IDRIGA" numerator, not
                ' from a per-document count.
                nNumRigheDDT = nNumRigheDDT + 1
                nQta = TP2N(drDDT("Qta"), "2")
                nrRiga = Str(IncrNumAdo("****IDRIGA"))

                ' inserisce la riga del DDT
                nRowsAgg = nRowsAgg + 1

                ' Every dtDDT row becomes a BOLLED_A line whatever its action; a discarded row
                ' keeps its brand, article and amounts here but has no movement and changes no
                ' article.
                sSQL = "INSERT INTO BOLLED_A (ANNO, NRO_REG, NRIGA, IDRIGA, MAGAZ, MARCA, ARTICOLO, UN_MIS , QTA, "
                sSQL = sSQL & " NETTO , CODIVA, DESCRI, PREZZO, NDEC, SCONTO, SCONTO2, SCONTO3, PREZZO_UNIT_SC, NUM_MOV ) VALUES ( "
                sSQL = sSQL & T2DB(sAnno) & ", "                                ' ANNO
                sSQL = sSQL & nDDT & ", "                                       ' NRO_REG
                sSQL = sSQL & Str(nNumRigheDDT) & ", "                              ' NRIGA
                sSQL = sSQL & nrRiga & ", "                                     ' IDRIGA
                sSQL = sSQL & T2DB(sC_Magazzino00) & ", "                            ' MAGAZ
                sSQL = sSQL & T2DB(drDDT("MarcaART")) & ", "              ' MARCA
                sSQL = sSQL & T2DB(drDDT("ArticoloART")) & ", "              ' ARTICOLO
                sUnMis = fTrascodificaUnitaMis(drDDT("UnMis"))
                sSQL = sSQL & T2DB(sUnMis) & ", "                               ' UM
                sSQL = sSQL & N2DB(nQta, "2") & ", "                      ' QTA
                sSQL = sSQL & N2DB(TP2N(drDDT("Netto"), sC_Deci2), sC_Deci2) & ", "          ' NETTO
                ' DESCRI takes DescArticolo, not the grid-edited DescArtART, which feeds only a
                ' newly created article's DESC_ART.
                sSQL = sSQL & T2DB(drDDT("CodIvaArt")) & ", "                        ' CODICE IVA
                sSQL = sSQL & T2DB(drDDT("DescArticolo")) & ", "                          ' DESCRIZIONE
                sDeciPrezzo = ControllaDecimali(drDDT.Item("Prezzo"))
                If Val(sDeciPrezzo) < 2 Then sDeciPrezzo = "2"

                If drDDT("Prezzo") <> 0 Then
                    sSQL = sSQL & N2DB(TP2N(drDDT("Prezzo"), sDeciPrezzo), sDeciPrezzo) & ", " ' PREZZO
                Else
                    ' Inserito nel digtabase il Prezzo scontato invece di prezzo. Vedi articolo 0000001193, linea 6
                    sSQL = sSQL & N2DB(TP2N(drDDT("PrScon"), sDeciPrezzo), sDeciPrezzo) & ", " ' PREZZO
                End If

                sSQL = sSQL & T2DB(sDeciPrezzo) & ", "                           ' decimali prezzo
                sSQL = sSQL & N2DB(TP2N(drDDT("Sc1"), sC_Deci2), sC_Deci2) & ", "                 ' SCONTO1
                sSQL = sSQL & N2DB(TP2N(drDDT("Sc2"), sC_Deci2), sC_Deci2) & ", "                 ' SCONTO2
                sSQL = sSQL & N2DB(TP2N(drDDT("Sc3"), sC_Deci2), sC_Deci2) & ", "                 ' SCONTO3
                sSQL = sSQL & N2DB(TP2N(drDDT("PrScon"), sDeciPrezzo), sDeciPrezzo) & " , "                  ' PREZZO_UNIT_SC
                ' NUM_MOV holds this row's MOVMAG number, or 0 when no movement was written.
                sSQL = sSQL & sAnnoNRemov & ") "                                                          ' NRO_REG_MOVMAG
                DbAgg(sSQL, 2)

                If SqlCode <> 0 Then
                    GoTo Err_Rollback

                End If

                ' ***
                ' aggiorna la tabella di associazione
                ' ***
                sSQL = "INSERT INTO BOLLED_A_MOVMAG (ANNO_DDT, NRO_REG_DDT, NRIGA_DDT, IDRIGA_DDT, ANNO_MOV, NRO_REG_MOV ) VALUES ( "
                ' Links DDT line and movement by year, DDT number, NRIGA and IDRIGA; the movement
                ' year is always the DDT year, and NRO_REG_MOV is 0 for rows without a movement.
                sSQL = sSQL & T2DB(sAnno) & ", "    ' ANNO_DDT
                sSQL = sSQL & nDDT & ", "           ' NRO_REG_DDT
                sSQL = sSQL & Str(nNumRigheDDT) & ", "         ' NRIGA_DDT
                sSQL = sSQL & nrRiga & ", "                ' IDRIGA_DDT
                sSQL = sSQL & T2DB(sAnno) & ", "    ' ANNO_MOV
                sSQL = sSQL & sAnnoNRemov & ") "                   ' NRO_REG_MOV
                DbAgg(sSQL, 2)


                If SqlCode <> 0 Then
                    GoTo Err_Rollback

                End If


                ' movimento di magazzino per l'articolo
                If drDDT("MarcaART") <> "" And drDDT("ArticoloART") <> "" And dgDDT.Rows(ii).Cells("Azione").Value <> sC_Scarta Then

                    ' crea l'articolo/marche se non esiste nel database

                    sSQL = "SELECT * From TAB_MARCHE "
                    ' A discarded row (Scarta) creates no brand or article and leaves stock as it
                    ' is, like the movement above.
                    sSQL = sSQL & " WHERE CODICE = " & T2DB(drDDT("MarcaART"))
                    ' The brand is inserted only when TAB_MARCHE has no row with this code, using
                    ' the grid description and zero for every numeric column; an existing brand is
                    ' left unchanged.
                    CreaRsAdo(sSQL, 2, False)
                    If dtAdo.Rows.Count = 0 Then

                        sSQL = "INSERT INTO TAB_MARCHE (CODICE, DESCRIZIONE, PERC_PROV, PREF_CODBARRE, SCA1, SCA2, SCA3, SCV1, SCV2, SCV3, PERCRIC, OBSOLETO) VALUES ( "
                        sSQL = sSQL & T2DB(drDDT("MarcaART")) & ", "       ' MARCA
                        sSQL = sSQL & T2DB(drDDT("DescMarcaART")) & ", "       ' DESCRIZIONE
                        sSQL = sSQL & " 0,  "        ' PERC_PROV
                        sSQL = sSQL & " 0,  "       ' PREF_CODBARRE
                        sSQL = sSQL & " 0, 0, 0, "       ' SCA1, SCA2, SCA3
                        sSQL = sSQL & " 0, 0, 0, "       ' SCV1, SCV2, SCV3
                        sSQL = sSQL & " 0,  "                ' PERCRIC
                        sSQL = sSQL & " 0)  "                  ' OBSOLETO

                        DbAgg(sSQL, 2)

                        If SqlCode <> 0 Then
                            GoTo Err_Rollback
                        End If
                    End If
                    dtAdo.Dispose()

                    ' The rate comes from TAB_PERIVA through connection 1 into dtAdo2; an unknown
                    ' code falls back to 22, which is then used as a percentage in the
                    ' VAT-inclusive list price.
                    sSQL = "SELECT ALIQUOTA FROM TAB_PERIVA WHERE CODICE = " & T2DB(drDDT("CodIvaART"))
                    CreaRsAdo2(sSQL, 1)

                    If dtAdo2.Rows.Count <> 0 Then
                        nAliq = dbN2N(dtAdo2, 0, "ALIQUOTA")
                    Else
                        nAliq = 22
                    End If
                    rsAdo2.Dispose()

                    ' One lookup decides between creating the article, with stock starting at 0,
                    ' and updating it, with stock read from ESISTENZA and DISPONIBILE of the found
                    ' row.
                    sSQL = "SELECT * From ARTICOLI "
                    sSQL = sSQL & " WHERE MARCA = " & T2DB(drDDT("MarcaART"))
                    sSQL = sSQL & " AND   ARTICOLO = " & T2DB(drDDT("ArticoloART"))
                    CreaRsAdo(sSQL, 2, False)
                    If dtAdo.Rows.Count = 0 Then

                        nArtInsert = nArtInsert + 1

                        ' la sSQL riguarda tabella ARTICOLI
                        sSQL = "INSERT INTO ARTICOLI  (MARCA, ARTICOLO, MAGAZZINO, COD_BARRE,COD_BARRE_ST, COD_BARRE_EAN128, DESC_ART, UNITA_MIS, UNITA_MIS2, RAPPORTO,  UNITA_MIS3, PESO_SPECIF, PEZZI_CONF, "
                        ' Barcodes, the EAN128 code, supplier codes and units are set only on
                        ' creation; later imports change stock, cost, the fitofarmaco columns and,
                        ' if chosen, the list price.
                        sSQL = sSQL & " NUM_DEC, PREZZO_LIST, PREZZO_IVA_INC, CONTO, NON_USARE, FITOFARM, FITONREG, FITODREG, FORNITORE, SIGLAFORN, MARCAFORN, ARTIFORN, COD_IVA , DATA_COD , "
                        sSQL = sSQL & " INSERITO_DA, DECORRENZA_LISTINO, ID_LISTINO, DTAGG_PREZZO_LIST "
                        sSQL = sSQL & " ) VALUES ( "
                        sSQL = sSQL & T2DB(drDDT("MarcaART")) & ", "                                         ' MARCA
                        sSQL = sSQL & T2DB(drDDT("ArticoloART")) & ", "                                     ' ARTICOLO - Bisogna inserire in ARTICOLO l'articolo del fornitore come da desiderata riportato in F09
                        sSQL = sSQL & T2DB(sC_Magazzino00) & ", "                                              ' MAGAZZINO
                        Dim sCodBar As String
                        ' CodBarreMETEL wins over CodBarreART when not empty; a non-blank code
                        ' goes through CalCodBarSt, whose return value becomes COD_BARRE_ST while
                        ' sCodBarEy, cleared before the call, becomes COD_BARRE; a blank code
                        ' leaves COD_BARRE_ST empty.
                        If drDDT("CodBarreMETEL") <> "" Then
                            sCodBar = drDDT("CodBarreMETEL")
                        Else
                            sCodBar = drDDT("CodBarreART")
                        End If
                        If Trim(sCodBar) <> "" Then
                            sCodBarEy = ""
                            sCodBarSt = CalCodBarSt(sCodBar, sCodBarEy)
                            sCodBar = sCodBarEy
                        Else
                            sCodBarSt = ""
                        End If
                        sSQL = sSQL & T2DB(sCodBar) & ", "      ' COD_BARRE
                        sSQL = sSQL & T2DB(sCodBarSt) & ", "      ' COD_BARRE_ST

                        ' The EAN128 input is the trimmed brand and article joined by a hyphen,
                        ' e.g. brand AB and article 123 give AB-123.
                        sEAN128 = EAN128_Str2BC(Trim(drDDT("MarcaART")) & "-" & Trim(drDDT("ArticoloART")))
                        sSQL = sSQL & T2DB(sEAN128) & ", "      ' COD_BARRE_EAN128

                        sSQL = sSQL & T2DB(drDDT("DescArtART")) & ", "                                     ' DESC_ART
                        sSQL = sSQL & T2DB(drDDT("UnMisART")) & ", "                                      ' UNITA_MIS
                        sSQL = sSQL & T2DB(drDDT("UnMis2ART")) & ", "                                      ' UNITA_MIS2
                        ' RAPPORTO, PESO_SPECIF and PEZZI_CONF each use the decimal count
                        ' ControllaDecimali returns for their own value, without the 2-decimal
                        ' minimum applied to prices.
                        sDeciSdt = ControllaDecimali(drDDT.Item("RapportoART"))
                        sSQL = sSQL & N2DB(TP2N(drDDT("RapportoART"), sDeciSdt), sDeciSdt) & ", "         ' RAPPORTO
                        sSQL = sSQL & T2DB(drDDT("UnMiS3ART")) & ", "                                      ' UNITA_MIS3
                        sDeciSdt = ControllaDecimali(drDDT.Item("PesoSpecifART"))
                        sSQL = sSQL & N2DB(TP2N(drDDT("PesoSpecifART"), sDeciSdt), sDeciSdt) & ", "         ' PESO_SPECIF
                        sDeciSdt = ControllaDecimali(drDDT.Item("PezziConfART"))
                        sSQL = sSQL & N2DB(TP2N(drDDT("PezziConfART"), sDeciSdt), sDeciSdt) & ", "         ' PEZZI_CONF
                        sSQL = sSQL & T2DB(drDDT("NumDecART")) & ", "                                      ' NUM_DEC
                        ' PREZZO_LIST
                        sPr = 0
                        ' List price choice: a non-zero Prezzo with any discount is taken as the
                        ' list price; otherwise PrezzoART if non-zero, else 0; e.g. Prezzo 10 with
                        ' Sc1 5 gives 10, Prezzo 10 without discounts and PrezzoART 12 gives 12.
                        sDeciSdt = ControllaDecimali(drDDT.Item("Prezzo"))
                        nPrezzo = TP2N(drDDT("Prezzo"), sDeciSdt)
                        nSc1 = TP2N(drDDT("Sc1"), sC_Deci2)
                        nSc2 = TP2N(drDDT("Sc2"), sC_Deci2)
                        nSc3 = TP2N(drDDT("Sc3"), sC_Deci2)
                        sDeciSdt = ControllaDecimali(drDDT.Item("PrezzoART"))
                        nPrListino = TP2N(drDDT("PrezzoART"), sDeciSdt)
                        If nPrezzo <> 0 And (nSc1 <> 0 Or nSc2 <> 0 Or nSc3 <> 0) Then
                            sPr = nPrezzo
                        Else
                            If nPrListino <> 0 Then
                                sPr = nPrListino
                            End If
                        End If

                        sDeciPrezzo = ControllaDecimali(sPr)
                        If Val(sDeciPrezzo) < 2 Then sDeciPrezzo = "2"
                        sSQL = sSQL & N2DB(TP2N(sPr, sDeciPrezzo), sDeciPrezzo) & ", "      ' PREZZO_LIST
                        ' PREZZO_IVA_INC
                        nPrListinoIvato = sPr + Arr((sPr * nAliq) / 100, sDeciPrezzo, 5)
                        ' The VAT-inclusive price adds the rate on top: sPr 10 at rate 22 gives 10
                        ' + 2.20 = 12.20, with sDeciPrezzo derived from sPr and raised to at least
                        ' 2.
                        sSQL = sSQL & N2DB(nPrListinoIvato, sDeciPrezzo) & ", "      ' PREZZO_IVA_INC

                        ' ALTRE INFO DELL'ARTICOLO
                        sSQL = sSQL & T2DB(drDDT("ContoART")) & ", "                                      ' CONTO
                        ' A new article starts usable; FITOFARM is true for any non-zero numeric
                        ' FitofarmacoART, so an empty or non-numeric value gives false.
                        sSQL = sSQL & B2DB(False) & " , "                                               ' NON_USARE
                        sSQL = sSQL & B2DB(IIf(Val(drDDT("FitofarmacoART")) = 0, False, True)) & ", "                                               ' FITOFARM
                        sSQL = sSQL & T2DB(drDDT("FitoNregART")) & ", "                                  ' FITONREG
                        sSQL = sSQL & D2DB(drDDT("FitoDregART")) & ", "                                  ' FITODREG

                        ' With k_FornProd checked the article's supplier is the document supplier
                        ' nFornitore; otherwise the row's ProduttoreART is used.
                        If k_FornProd.Checked Then
                            sSQL = sSQL & Str(nFornitore) & ", "      ' FORNITORE
                        Else
                            sSQL = sSQL & T2DB(drDDT("ProduttoreART")) & ", "      ' FORNITORE
                        End If

                        sSQL = sSQL & T2DB(drDDT("SiglaART")) & ", "                                    ' SIGLAFORN
                        sSQL = sSQL & T2DB(drDDT("MarchioART")) & ", "                                  ' MARCAFORN
                        sSQL = sSQL & T2DB(drDDT("ArticoloART")) & ", "                                 ' ARTIFORN
                        sSQL = sSQL & T2DB(drDDT("CodIvaART")) & ", "                                 ' CODICE IVA
                        ' DATA_COD and DTAGG_PREZZO_LIST take today's date, and INSERITO_DA is
                        ' fixed at M on this path.
                        sSQL = sSQL & D2DB(Format(Now, "dd/MM/yyyy")) & ", "                                         ' DATA_COD
                        sSQL = sSQL & T2DB("M") & ", "                                         ' INSERITO_DA
                        sSQL = sSQL & D2DB(drDDT("DecListMETEL")) & ", "                                         ' DECORRENZA_LISTINO
                        sSQL = sSQL & T2DB(drDDT("NumListMETEL")) & ", "                                         ' ID_LISTINO
                        sSQL = sSQL & D2DB(Format(Now, "dd/MM/yyyy")) & ") "         ' DTAGG_PREZZO_LIST

                        DbAgg(sSQL, 2)

                        If SqlCode <> 0 Then
                            GoTo Err_Rollback
                        End If
                        ' A new article starts from zero, so after the quantity is added its
                        ' ESISTENZA and DISPONIBILE both equal the delivered quantity.
                        nEsistenza = 0
                        nDisponibile = 0
                    Else

                        nArtUpdate = nArtUpdate + 1

                        nEsistenza = dbN2N(dtAdo, 0, "ESISTENZA")
                        nDisponibile = dbN2N(dtAdo, 0, "DISPONIBILE")
                    End If
                    dtAdo.Dispose()

                    ' The received quantity raises both on-hand and available stock, e.g. existing
                    ' 5 and Qta 3 give 8 for each.
                    nEsistenza = nEsistenza + nQta
                    nDisponibile = nDisponibile + nQta

                    ' Recomputed here because the creation branch, which also sets them, is
                    ' skipped for existing articles.
                    sDeciSdt = ControllaDecimali(drDDT.Item("Prezzo"))
                    nPrezzo = TP2N(drDDT("Prezzo"), sDeciSdt)
                    nSc1 = TP2N(drDDT("Sc1"), sC_Deci2)
                    nSc2 = TP2N(drDDT("Sc2"), sC_Deci2)
                    nSc3 = TP2N(drDDT("Sc3"), sC_Deci2)

                    sDeciSdt = ControllaDecimali(drDDT.Item("PrezzoART"))
                    nPrListino = TP2N(drDDT("PrezzoART"), sDeciSdt)

                    ' Every imported article is marked usable again; the list price columns are
                    ' added only when SI was chosen and the chosen price is non-zero, so a zero
                    ' never overwrites an existing list price.
                    sSQL = "UPDATE ARTICOLI SET NON_USARE = 0 , "
                    If sAggiornaListini = "SI" Then
                        sPr = 0
                        If nPrezzo <> 0 And (nSc1 <> 0 Or nSc2 <> 0 Or nSc3 <> 0) Then
                            sPr = nPrezzo
                        Else
                            If nPrListino <> 0 Then
                                sPr = nPrListino
                            End If
                        End If
                        If sPr <> 0 Then
                            ' Uses sDeciPrezzo as last set for this row: from Prezzo at the DDT
                            ' line insert, or from sPr when the article was just created.
                            nPrListinoIvato = sPr + Arr((sPr * nAliq) / 100, sDeciPrezzo, 5)
                            sSQL = sSQL & " PREZZO_LIST =  " & N2DB(TP2N(sPr, sDeciPrezzo), sDeciPrezzo) & ", "
                            sSQL = sSQL & " PREZZO_IVA_INC =  " & N2DB(nPrListinoIvato, sDeciPrezzo) & ", "
                            sSQL = sSQL & " DTAGG_PREZZO_LIST =  " & D2DB(Format(Now, "dd/MM/yyyy")) & ", "
                        End If
                    End If
                    ' The last cost is always the discounted unit price PrScon and the last load
                    ' date the registration date, whether or not list prices are updated.
                    sSQL = sSQL & " ULT_COSTOA =  " & N2DB(TP2N(drDDT("PrScon"), sDeciPrezzo), sDeciPrezzo) & ", "
                    sSQL = sSQL & " ULT_CARICO = " & D2DB(txtDataReg.Text) & ", "          ' ULT_CARICO
                    ' Both stock figures are written with the decimal count derived from the new
                    ' on-hand quantity.
                    sDeciSdt = ControllaDecimali(nEsistenza)
                    sSQL = sSQL & " ESISTENZA =  " & N2DB(nEsistenza, sDeciSdt) & ", "
                    sSQL = sSQL & " DISPONIBILE = " & N2DB(nDisponibile, sDeciSdt) & ", "
                    sSQL = sSQL & " FITOFARM = " & B2DB(IIf(Val(drDDT("FitofarmacoART")) = 0, False, True)) & ", "
                    sSQL = sSQL & " FITONREG = " & T2DB(drDDT("FitoNregART")) & ", "
                    sSQL = sSQL & " FITODREG = " & D2DB(drDDT("FitoDregART"))
                    sSQL = sSQL & " WHERE MARCA = " & T2DB(drDDT("MarcaART"))
                    sSQL = sSQL & " AND   ARTICOLO = " & T2DB(drDDT("ArticoloART"))
                    DbAgg(sSQL, 2)

                    If SqlCode <> 0 Then
                        GoTo Err_Rollback

                    End If
                End If ' movimento di magazzino per l'articolo

            Next


            ' è andato tutto bene: commit della transazione
            DbTrCommit(2)
            ' The commit precedes any file handling, so an error while copying, deleting or
            ' renaming files does not undo the imported DDT.
            ScriviLOG("MSG - Import DDT terminato ", LogMSG)


            ' nRowsAgg counts every dtDDT row, discarded ones included, while the article counters
            ' count only rows that reached the article step.
            tsLblFase.Text = "DDT Acq. Creato correttamente con " & nRowsAgg.ToString & " ART inseriti: " & nArtInsert.ToString & " ART agg.: " & nArtUpdate.ToString


            ' In LOCAL mode the source is archived under ELAB next to it, in a subfolder chosen by
            ' sCodTra; a trace code not matched below leaves the file where it is.
            If sModalita = "LOCAL" Then
                ScriviLOG("MSG - moadlità LOCAL: sposta i files elaborati: tracciato >> " & sCodTra, LogMSG)
                Dim sNomeFileDest As String = ""
                Dim sPath As String = ""
                SeparaPathFile(sNomeFile, sPath, sNomeFileDest)

                ' Folders are created only when Dir reports them missing, and in each branch the
                ' original is deleted only after Dir finds the copy.
                If Dir(sPath & "\ELAB", vbDirectory) = "" Then MkDir(sPath & "\ELAB")

                ' BSDDT, IDGDDT, EG01DDT, EMMEPIDDT and SACCHIDDT each map to their own ELAB
                ' subfolder; the branches differ only in that folder name.
                If sCodTra = "BSDDT" Then
                    If Dir(sPath & "\ELAB\BIESSE", vbDirectory) = "" Then MkDir(sPath & "\ELAB\BIESSE")
                    ScriviLOG("MSG - copia di " & sNomeFile & " in " & sPath & "\ELAB\BIESSE\" & sNomeFileDest, LogMSG)
                    FileCopy(sNomeFile, sPath & "\ELAB\BIESSE\" & sNomeFileDest)
                    If Dir(sPath & "\ELAB\BIESSE\" & sNomeFileDest, vbNormal) <> "" Then
                        ScriviLOG("MSG - cancellazione di " & sNomeFile, LogMSG)
                        Kill(sNomeFile)
                    End If
                Else

                    If sCodTra = "IDGDDT" Then
                        If Dir(sPath & "\ELAB\IDG", vbDirectory) = "" Then MkDir(sPath & "\ELAB\IDG")
                        ScriviLOG("MSG - copia di " & sNomeFile & " in " & sPath & "\ELAB\IDG\" & sNomeFileDest, LogMSG)
                        FileCopy(sNomeFile, sPath & "\ELAB\IDG\" & sNomeFileDest)
                        If Dir(sPath & "\ELAB\IDG\" & sNomeFileDest, vbNormal) <> "" Then
                            ScriviLOG("MSG - cancellazione di " & sNomeFile, LogMSG)
                            Kill(sNomeFile)
                        End If
                    Else
                        If sCodTra = "EG01DDT" Then
                            If Dir(sPath & "\ELAB\ELETTROGR01", vbDirectory) = "" Then MkDir(sPath & "\ELAB\ELETTROGR01")
                            ScriviLOG("MSG - copia di " & sNomeFile & " in " & sPath & "\ELAB\ELETTROGR01\" & sNomeFileDest, LogMSG)
                            FileCopy(sNomeFile, sPath & "\ELAB\ELETTROGR01\" & sNomeFileDest)
                            If Dir(sPath & "\ELAB\ELETTROGR01\" & sNomeFileDest, vbNormal) <> "" Then
                                ScriviLOG("MSG - cancellazione di " & sNomeFile, LogMSG)
                                Kill(sNomeFile)
                            End If

                        Else

                            If sCodTra = "EMMEPIDDT" Then
                                If Dir(sPath & "\ELAB\EMMEPI", vbDirectory) = "" Then MkDir(sPath & "\ELAB\EMMEPI")
                                ScriviLOG("MSG - copia di " & sNomeFile & " in " & sPath & "\ELAB\EMMEPI\" & sNomeFileDest, LogMSG)
                                FileCopy(sNomeFile, sPath & "\ELAB\EMMEPI\" & sNomeFileDest)
                                If Dir(sPath & "\ELAB\EMMEPI\" & sNomeFileDest, vbNormal) <> "" Then
                                    ScriviLOG("MSG - cancellazione di " & sNomeFile, LogMSG)
                                    Kill(sNomeFile)
                                End If

                            Else

                                If sCodTra = "SACCHIDDT" Then
                                    If Dir(sPath & "\ELAB\SACCHI", vbDirectory) = "" Then MkDir(sPath & "\ELAB\SACCHI")
                                    ScriviLOG("MSG - copia di " & sNomeFile & " in " & sPath & "\ELAB\SACCHI\" & sNomeFileDest, LogMSG)
                                    FileCopy(sNomeFile, sPath & "\ELAB\SACCHI\" & sNomeFileDest)
                                    If Dir(sPath & "\ELAB\SACCHI\" & sNomeFileDest, vbNormal) <> "" Then
                                        ScriviLOG("MSG - cancellazione di " & sNomeFile, LogMSG)
                                        Kill(sNomeFile)
                                    End If
                                End If

                            End If

                        End If

                    End If

                End If

            End If


            ' Outside LOCAL mode the file is archived both on the FTP server and locally, and only
            ' if the local file still exists.
            If sModalita <> "LOCAL" Then
                If Dir(sNomeFile, vbNormal) <> "" Then
                    ScriviLOG("MSG - spostamento file elaborati su FTP ", LogMSG)
                    Dim oFile As System.IO.FileInfo = New System.IO.FileInfo(sNomeFile)

                    ' The remote folder is keyed by the PARTIVA of the company named by the
                    ' SOCIETA ini setting; a blank PARTIVA falls back to COD_FIS, and an unknown
                    ' company leaves the key empty.
                    Dim sDescrSocieta As String = GetMyIni("MAIN", "SOCIETA")
                    Dim sPartIva As String = ""

                    sSQL = "SELECT * FROM SOCIETA  "
                    sSQL = sSQL & " WHERE SOCIETA = " & T2DB(sDescrSocieta)
                    CreaRsAdo(sSQL, 2, False)

                    If dtAdo.Rows.Count > 0 Then
                        sPartIva = DBT2T(dtAdo, 0, "PARTIVA")
                        If sPartIva.Trim = "" Then
                            sPartIva = DBT2T(dtAdo, 0, "COD_FIS")
                        End If
                    End If
                    dtAdo.Dispose()

                    ScriviLOG("MSG - lettura parametri FTP ", LogMSG)
                    ' Called before sPathB2B and the FTP server, user and password are read just
                    ' below.
                    leggiParametriFtp()
                    Dim sPathElabFtp As String = sPathB2B & sPartIva & "/ELAB/"

                    Dim fCli As New valvaNor.Utilities.FTP.FTPclient(sServerFTP, sUteFTP, sPwdFTP)

                    Dim sFileNameRemoto As String = oFile.Name
                    ' The same "#DTV" to "DTV" replacement is applied to name and full path, so
                    ' the remote name may differ from the local one.
                    sFileNameRemoto = Replace(sFileNameRemoto, "#DTV", "DTV")
                    Dim sFullPathRemoto As String = oFile.FullName
                    sFullPathRemoto = Replace(sFullPathRemoto, "#DTV", "DTV")
                    ScriviLOG("MSG - verifica l'esistenza del file su FTP " & sPathB2B & sPartIva & "/" & sFileNameRemoto, LogMSG)
                    ' An existing remote file is moved into ELAB under the same key by rename; a
                    ' missing one is only logged and noted in the status bar, and the local
                    ' archive below still runs.
                    If fCli.FtpFileExists(sPathB2B & sPartIva & "/" & sFileNameRemoto) Then
                        fCli.FtpRename(sPathB2B & sPartIva & "/" & sFileNameRemoto, sPathElabFtp & sFileNameRemoto)
                        ScriviLOG("MSG - caricamento file nella cartella elaborati " & sFullPathRemoto & " >>> " & sPathElabFtp & sFileNameRemoto, LogMSG)
                    Else
                        ScriviLOG("MSG -il file non esiste su FTP ", LogMSG)
                        tsLblFase.Text = tsLblFase.Text & " - file remoto non esite perchè elaborato in locale "
                    End If


                    Dim sNomeFileDest As String = ""
                    Dim sPath As String = ""
                    SeparaPathFile(sNomeFile, sPath, sNomeFileDest)

                    If Dir(sPath & "\ELAB", vbDirectory) = "" Then MkDir(sPath & "\ELAB")
                    ScriviLOG("MSG - copia di " & sNomeFile & " in " & sPath & "\ELAB\" & sNomeFileDest, LogMSG)
                    ' Here the copy goes straight into ELAB with no per-trace subfolder, and the
                    ' original is deleted only once the copy is found.
                    FileCopy(sNomeFile, sPath & "\ELAB\" & sNomeFileDest)

                    If Dir(sPath & "\ELAB\" & sNomeFileDest, vbNormal) <> "" Then
                        ScriviLOG("MSG - cancellazione di " & sNomeFile, LogMSG)
                        Kill(sNomeFile)
                    End If


                End If
            End If
            ' The form closes only on success; after a rollback it stays open with the grid as
            ' edited.
            MsgBox("Import terminato", vbOKOnly)
            Me.Close()

        Else

' Reached by falling into the Else when the header insert fails, or by GoTo from any later failed
' write; the transaction begun by dDbTrIni(2) is rolled back and SqlDesErr is shown.
Err_Rollback:
            DbTrRollback(2) ' rollback
            MsgBox("Errore importazione DDT:  " & SqlDesErr, vbExclamation, Me.Text)
        End If
    End Sub


End Class
