' Loads a supplier delivery note (DDT) from an XML file into this form. The supplier is resolved
' in ANAG_FOR. Every RIGA element is then matched against the article archive through a cascade of
' single-row queries, falling back to the METEL tables when nothing matches. Each kept line is
' written to the dtDDT DataTable and, in parallel, to a hand-built dgDDT grid row with the same
' column names. All queries share sSQL, dtAdo and dtAdo2, so each result must be read before the
' next CreaRsAdo call replaces it. The user then picks an action per line in the Azione column.
Imports System.IO
Imports System.Xml
Imports valvaNor.Globale

Partial Public Class frmImpDDT
    Inherits Form

    ''' <summary>
    ''' Fills the form from the XML file slNomeFile. A non-empty spCodForn selects the supplier by
    ''' code; otherwise spPivaForn is used as VAT number or fiscal code. When the supplier is found,
    ''' spPivaForn is overwritten with the stored VAT number, and that value ends up in txtPivaForn.
    ''' Both dtDDT and dgDDT are rebuilt from scratch, so a second call discards the rows of the
    ''' previous load.
    ''' </summary>
    Public Sub CaricaDDT(ByVal spCodForn As String, ByVal spPivaForn As String, ByVal slNomeFile As String)

        Dim Xml As XmlDocument = New XmlDocument
        Dim RigheDDT As XmlNodeList
        Dim Node As XmlNode
        Dim DatiArtNode As XmlNode
        Dim MetelNode As XmlNode
        Dim xnNumDoc As String
        Dim xdDataDoc As String
        Dim xnCodFornDDT As Long
        Dim xsRagSocDDT As String
        Dim xsStato As String
        Dim Art_NonUsare As String
        Dim xs_Decimali As String
        Dim Art_MarcaT As String
        Dim Art_DescrMarcaT As String
        Dim Art_CodArtT As String
        Dim Art_DesArtT As String
        Dim Art_UnMisTxt As String
        Dim Art_PrezzoS As String
        Dim Art_DecimaliTxt As String
        Dim xs_Marca As String
        Dim xs_Articolo As String
        Dim xs_DescArticolo As String
        Dim xs_UnMis As String
        Dim xs_Qta As String
        Dim xs_Prezzo As String
        Dim xs_Sc1 As String
        Dim xs_Sc2 As String
        Dim xs_Sc3 As String
        Dim xs_PrezzoScont As String
        Dim xs_Netto As String
        Dim xs_IVA As String
        Dim AAA_Aliq As String
        Dim Art_CodBarre As String
        Dim Art_CodArt As String
        Dim Art_DesArt As String
        Dim Art_MarcaTxt As String
        Dim Art_DescrMarca As String
        Dim Art_PrezzoArt As String
        Dim Art_UnMis As String
        Dim Art_UnMis2 As String
        Dim Art_Rapporto As String
        Dim Art_UnMis3 As String
        Dim Art_Pspecif As String
        Dim Art_PezziC As String
        Dim Art_Decimali As String
        Dim Art_Conto As String
        Dim Art_Obsoleto As String
        Dim Art_Fitofarmaco As String
        Dim Art_FitoNreg As String
        Dim Art_FitoDreg As String
        Dim Art_Produttore As String
        Dim Art_IVA As String
        Dim Art_PrezzoMetel As String
        Dim Art_NumLiST As String
        Dim Art_DecLisT As String
        Dim Art_EanMet As String
        Dim Art_SIGLA As String
        Dim Art_IDLISTINO As Long
        Dim Art_MARCHIO As String
        Dim Art_CODICE_1C As String
        Dim Art_PREZZO As Decimal
        Dim Art_MOLT_PREZZO As Decimal
        Dim Artt_TrovatoSuArtConv As Boolean
        Dim Prezzo_DDT As Double
        Dim Prezzo_Listino As Double
        Dim Prezzo_ListinoAlternativo As Double
        Dim Art_File1 As FileStream
        Dim PrezzoScont As Decimal

        ' The wait cursor stays set for the whole synchronous load and is restored only at the
        ' very end of the method.
        Cursor = Cursors.WaitCursor

        ' Carico il documento XML DDT
        Art_File1 = New FileStream(slNomeFile, FileMode.Open, FileAccess.Read)

        ' Reperisco l'IVA di sistema (da usare come default)
        AAA_Aliq = sGblCodIva

        ' Carico Dal filesystem e recupero proprieta dal file XML
        Xml.XmlResolver = Nothing
        ' XmlResolver is cleared before Load so the parser does not fetch external DTDs or
        ' entities named in the file. The stream stays open until Art_File1.Close near the end,
        ' after the grid is filled.
        Xml.Load(Art_File1)

        tsLblFase.Text = "Caricamento DDT in corso"

        ' The root element must be named dataroot and carry NUM_DOC and DATA_DOC children. If one
        ' is missing, the indexer returns Nothing and the InnerText read raises an exception.
        ' DATA_DOC is kept as text and converted with CDate only when the header fields are filled
        ' after the loop.
        Node = Xml.Item("dataroot")
        xnNumDoc = Node("NUM_DOC").InnerText
        xdDataDoc = Node("DATA_DOC").InnerText
        Format(Now, "dd/MM/yyyy")
        Str(Year(Now))

        ' Supplier lookup: a non-empty code wins and is read through Val and Str, so "00123"
        ' becomes the numeric literal 123. Otherwise the length of the tax identifier picks the
        ' column. Up to 11 characters it is compared with PART_IVA; longer values, such as a
        ' 16-character fiscal code, are compared with COD_FISC.
        sSQL = "SELECT FORNITORE, RAG_SOC1 , PART_IVA " &
                "FROM ANAG_FOR "
        If spCodForn <> "" Then
            sSQL = sSQL & " WHERE FORNITORE = " & Str(Val(spCodForn))
        Else
            If spPivaForn.Length > 11 Then
                sSQL = sSQL & " WHERE COD_FISC = " & T2DB(spPivaForn)
            Else
                sSQL = sSQL & " WHERE PART_IVA = " & T2DB(spPivaForn)
            End If

        End If
        Call CreaRsAdo(sSQL, eConGest, False)
        ' Only the first returned row is used. When no supplier matches, the code becomes 0 and
        ' the name empty, while spPivaForn keeps the caller's value. The later ARTICOLI_FORN
        ' queries then filter on FORNITORE = 0.
        If dtAdo.Rows.Count <> 0 Then
            xnCodFornDDT = dbN2N(dtAdo, 0, "FORNITORE")
            xsRagSocDDT = DBT2T(dtAdo, 0, "RAG_SOC1")
            spPivaForn = DBT2T(dtAdo, 0, "PART_IVA")
        Else
            xnCodFornDDT = 0
            xsRagSocDDT = ""
        End If
        rsAdo.Dispose()

        ' nFornitore and sRagSoc1 are set from the lookup result, 0 and empty when the supplier
        ' was not found, so after a call they hold the supplier of the last loaded DDT.
        nFornitore = xnCodFornDDT
        sRagSoc1 = xsRagSocDDT

        ' dtDDT is emptied and its schema rebuilt on every call. Quantities, prices, discounts and
        ' totals are Decimal, while the archive price PrezzoART and the METEL price PrezzoMETEL
        ' are kept as text. MarchioART and SiglaART exist only in the table and have no grid
        ' column. The grid instead has Img, Azione and StatoPrezzo, which have no table column.
        dtDDT.Rows.Clear()
        dtDDT.Columns.Clear()

        dtDDT.Columns.Add("Stato", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("Marca", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("Articolo", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("DescArticolo", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("UnMis", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("Qta", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("Prezzo", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("Sc1", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("Sc2", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("Sc3", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("PrScon", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("Netto", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("CodIva", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("CodBarreART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("CodBarreMETEL", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("ArticoloART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("DescArtART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("SiglaART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("MarchioART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("MarcaART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("DescMarcaART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("PrezzoART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("PrezzoMETEL", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("NumListMETEL", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("DecListMETEL", System.Type.GetType("System.String"))

        dtDDT.Columns.Add("UnMisART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("UnMis2ART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("RapportoART", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("UnMis3ART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("PesoSpecifART", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("PezziConfART", System.Type.GetType("System.Decimal"))
        dtDDT.Columns.Add("NumDecART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("ContoART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("ObsoletoART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("FitofarmacoART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("FitoNregART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("FitoDregART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("ProduttoreART", System.Type.GetType("System.String"))
        dtDDT.Columns.Add("CodIvaART", System.Type.GetType("System.String"))

        ' The grid is unbound and built column by column, so the order here fixes the indexes: Img
        ' is 0, Stato 1 and Azione 2. Azione is therefore the column whose width is set to 120
        ' after the loop. Cells are later addressed by name, so each name must match the one used
        ' when filling rows.
        dgDDT.Columns.Clear()

        ' Img holds the status icon from ImageList1. With Image and NullValue set to Nothing, rows
        ' that get no icon show an empty cell rather than the standard missing-image glyph.
        Dim ColImg As New DataGridViewImageColumn()
        ColImg.Image = Nothing
        ColImg.Name = "Img"
        ColImg.HeaderText = ""
        ColImg.DefaultCellStyle.NullValue = Nothing
        dgDDT.Columns.Add(ColImg)

        dgDDT.Columns.Add("Stato", "Stato")

        ' The combo offers an empty choice plus the insert, use-existing and discard actions. Any
        ' value written to an Azione cell must be one of these four items, otherwise the
        ' DataGridView raises a DataError when it formats the cell.
        Dim ColumCombo As New DataGridViewComboBoxColumn()
        With ColumCombo
            .Name = "Azione"
            .HeaderText = "Azione"
            .Items.AddRange("", sC_Inse, sC_codEsist, sC_Scarta)
        End With
        dgDDT.Columns.Add(ColumCombo)

        dgDDT.Columns.Add("Marca", "Marca")
        dgDDT.Columns.Add("Articolo", "Articolo")
        dgDDT.Columns.Add("DescArticolo", "Descrizione")
        dgDDT.Columns.Add("UnMis", "Un.Mis.")
        dgDDT.Columns.Add("Qta", "Qta")
        dgDDT.Columns.Add("Prezzo", "Prezzo")

        ' StatoPrezzo gets an icon and tooltip only when the DDT price differs from a list price;
        ' otherwise its Nothing NullValue leaves the cell blank.
        Dim ColImgPrezzo As New DataGridViewImageColumn()
        ColImgPrezzo.Image = Nothing
        ColImgPrezzo.Name = "StatoPrezzo"
        ColImgPrezzo.HeaderText = "!"
        ColImgPrezzo.DefaultCellStyle.NullValue = Nothing
        dgDDT.Columns.Add(ColImgPrezzo)

        dgDDT.Columns.Add("Sc1", "Sc1")
        dgDDT.Columns.Add("Sc2", "Sc2")
        dgDDT.Columns.Add("Sc3", "Sc3")
        dgDDT.Columns.Add("PrScon", "Pr.Scontato")
        dgDDT.Columns.Add("Netto", "Tot.Netto")
        dgDDT.Columns.Add("CodIva", "Cod.Iva")
        dgDDT.Columns.Add("MarcaART", "ART. Marca")
        dgDDT.Columns.Add("DescMarcaART", "ART. Descr.Marca")
        dgDDT.Columns.Add("ArticoloART", "ART. Cod.Articolo")
        dgDDT.Columns.Add("DescArtART", "ART. Descrizione")
        dgDDT.Columns.Add("PrezzoART", "ART. Prezzo")
        dgDDT.Columns.Add("PrezzoMETEL", "METEL. Prezzo")
        dgDDT.Columns.Add("NumListMETEL", "METEL Num.List.")
        dgDDT.Columns.Add("DecListMETEL", "METEL Dec.List.")

        dgDDT.Columns.Add("UnMisART", "ART. Un.Mis")
        dgDDT.Columns.Add("CodBarreART", "ART. Cod.Barre")
        dgDDT.Columns.Add("CodBarreMETEL", "METEL. Cod.Barre")
        dgDDT.Columns.Add("UnMis2ART", "ART. Un.Mis2")
        dgDDT.Columns.Add("RapportoART", "ART. Rapporto")
        dgDDT.Columns.Add("UnMis3ART", "ART. Un.Mis3")
        dgDDT.Columns.Add("PesoSpecifART", "ART. PesoSpecif.")
        dgDDT.Columns.Add("PezziConfART", "ART. Pezzi Conf.")
        dgDDT.Columns.Add("NumDecART", "ART. NumDec.")
        dgDDT.Columns.Add("ContoART", "ART. Conto Ric.")
        dgDDT.Columns.Add("ObsoletoART", "ART. Obsoleto")
        dgDDT.Columns.Add("FitofarmacoART", "ART. Fitofarmaco")
        dgDDT.Columns.Add("FitoNregART", "ART. Fito Num.Reg.")
        dgDDT.Columns.Add("FitoDregART", "ART. Fito Data Reg.")
        dgDDT.Columns.Add("ProduttoreART", "ART. Produttore")
        dgDDT.Columns.Add("CodIvaART", "ART. Cod.Iva")

        ' Among the DDT columns only Azione stays editable. MarcaART and ArticoloART are also left
        ' out of this column-level lock, like the two description columns named in the note below.
        ' These four are locked or unlocked per row according to the action.
        dgDDT.Columns.Item("Stato").ReadOnly = True
        dgDDT.Columns.Item("Azione").ReadOnly = False
        dgDDT.Columns.Item("Marca").ReadOnly = True
        dgDDT.Columns.Item("Articolo").ReadOnly = True
        dgDDT.Columns.Item("DescArticolo").ReadOnly = True
        dgDDT.Columns.Item("UnMis").ReadOnly = True
        dgDDT.Columns.Item("Qta").ReadOnly = True
        dgDDT.Columns.Item("Prezzo").ReadOnly = True
        dgDDT.Columns.Item("Sc1").ReadOnly = True
        dgDDT.Columns.Item("Sc2").ReadOnly = True
        dgDDT.Columns.Item("Sc3").ReadOnly = True
        dgDDT.Columns.Item("PrScon").ReadOnly = True
        dgDDT.Columns.Item("Netto").ReadOnly = True
        dgDDT.Columns.Item("CodIva").ReadOnly = True

        dgDDT.Columns.Item("CodBarreART").ReadOnly = True
        dgDDT.Columns.Item("CodBarreMETEL").ReadOnly = True
        ' DescArtART e DescMarcaART si bloccano riga per riga (sotto): Mono non lascia modificare
        ' una cella di una colonna ReadOnly anche se la cella non lo è
        dgDDT.Columns.Item("PrezzoART").ReadOnly = True
        dgDDT.Columns.Item("PrezzoMETEL").ReadOnly = True
        dgDDT.Columns.Item("NumListMETEL").ReadOnly = True
        dgDDT.Columns.Item("DecListMETEL").ReadOnly = True
        dgDDT.Columns.Item("UnMisART").ReadOnly = True
        dgDDT.Columns.Item("UnMis2ART").ReadOnly = True
        dgDDT.Columns.Item("RapportoART").ReadOnly = True
        dgDDT.Columns.Item("UnMis3ART").ReadOnly = True
        dgDDT.Columns.Item("PesoSpecifART").ReadOnly = True
        dgDDT.Columns.Item("PezziConfART").ReadOnly = True
        dgDDT.Columns.Item("NumDecART").ReadOnly = True
        dgDDT.Columns.Item("ContoART").ReadOnly = True
        dgDDT.Columns.Item("ObsoletoART").ReadOnly = True
        dgDDT.Columns.Item("FitofarmacoART").ReadOnly = True
        dgDDT.Columns.Item("FitoNregART").ReadOnly = True
        dgDDT.Columns.Item("FitoDregART").ReadOnly = True
        dgDDT.Columns.Item("ProduttoreART").ReadOnly = True
        dgDDT.Columns.Item("CodIvaART").ReadOnly = True

        ' Carico le RIGHE del DDT e inizio ad inserirle nella temporanea
        RigheDDT = Xml.GetElementsByTagName("RIGA")
        ' GetElementsByTagName collects RIGA elements at any depth, in document order. The bar
        ' starts at 1 and is bumped once per RIGA, including skipped ones. With 20 lines, Maximum
        ' is 21 and the last increment lands exactly on it.
        tsPb1.Maximum = RigheDDT.Count + 1
        tsPb1.Value = 1
        tsPb1.Visible = True

        For Each Node In RigheDDT

            ' Refresh repaints the form on every line because the loop runs on the UI thread.
            ' Without it, the progress bar and labels would not redraw until the load ends.
            Me.Refresh()
            ' Every RIGA needs MARCA, ART, DESC, UN_MIS, QTA, PREZZO, SC1, SC2, SC3, PREZZO_SC,
            ' NETTO and IVA children. These reads are not wrapped in Try, so a missing element
            ' raises an exception that ends the load, unlike the DATI_ART children read below.
            xs_Marca = Node("MARCA").InnerText.Trim
            xs_Articolo = xmlT2T(Node("ART").InnerText.Trim)
            xs_DescArticolo = xmlT2T(Node("DESC").InnerText.Trim)
            xs_UnMis = Node("UN_MIS").InnerText.Trim
            xs_UnMis = fTrascodificaUnitaMis(xs_UnMis)
            xs_Qta = Node("QTA").InnerText.Trim
            xs_Prezzo = Node("PREZZO").InnerText.Trim
            xs_Decimali = ControllaDecimali(xs_Prezzo)
            If Val(xs_Decimali) < "2" Then
                xs_Decimali = "2"
            End If
            xs_Sc1 = Node("SC1").InnerText.Trim
            xs_Sc2 = Node("SC2").InnerText.Trim
            xs_Sc3 = Node("SC3").InnerText.Trim
            xs_PrezzoScont = Node("PREZZO_SC").InnerText.Trim
            xs_Netto = Node("NETTO").InnerText.Trim
            xs_IVA = Node("IVA").InnerText.Trim
            ' The file's VAT code is normalised: a bare 4 becomes "04" and an empty value takes
            ' the system default sGblCodIva.
            If xs_IVA = "4" Then xs_IVA = "04"
            If xs_IVA = "" Then xs_IVA = sGblCodIva

            'Cerco il nodo DATI_ART per poter inserire eventuali informazioni (es. Farmaco) nella tabella apposita
            DatiArtNode = Node.Item("DATI_ART")
            ' DATI_ART is optional. When it is present with children, the article data comes from
            ' the file itself, keyed by the line's own MARCA and ART. Each child is read in its
            ' own Try because the indexer returns Nothing for a missing element and InnerText then
            ' throws. The catch turns that into an empty string, so any subset of children is
            ' accepted.
            If DatiArtNode Is Nothing = False Then
                If DatiArtNode.HasChildNodes = True Then
                    Art_MarcaTxt = xs_Marca
                    Art_CodArt = xs_Articolo
                    Try
                        Art_CodBarre = DatiArtNode("COD_BARRE").InnerText.Trim
                    Catch ex As Exception
                        Art_CodBarre = ""
                    End Try
                    Try
                        Art_DesArt = xmlT2T(DatiArtNode("DESC_ART").InnerText.Trim)
                    Catch ex As Exception
                        Art_DesArt = ""
                    End Try
                    Try
                        Art_DescrMarca = DatiArtNode("DESC_MARCA").InnerText.Trim
                    Catch ex As Exception
                        Art_DescrMarca = ""
                    End Try
                    Try
                        Art_UnMis = DatiArtNode("UNITA_MIS").InnerText.Trim
                        ' PCE is mapped to PZ for each of the three units of measure, so
                        ' UNITA_MIS, UNITA_MIS2 and UNITA_MIS3 holding PCE all end up as PZ.
                        If Art_UnMis = "PCE" Then Art_UnMis = "PZ"
                    Catch ex As Exception
                        Art_UnMis = ""
                    End Try
                    Try
                        Art_UnMis2 = DatiArtNode("UNITA_MIS2").InnerText.Trim
                        If Art_UnMis2 = "PCE" Then Art_UnMis2 = "PZ"
                    Catch ex As Exception
                        Art_UnMis2 = ""
                    End Try
                    Try
                        Art_Rapporto = DatiArtNode("RAPPORTO").InnerText.Trim
                    Catch ex As Exception
                        Art_Rapporto = ""
                    End Try
                    Try
                        Art_UnMis3 = DatiArtNode("UNITA_MIS3").InnerText.Trim
                        If Art_UnMis3 = "PCE" Then Art_UnMis3 = "PZ"
                    Catch ex As Exception
                        Art_UnMis3 = ""
                    End Try
                    Try
                        Art_Pspecif = DatiArtNode("PESO_SPECIF").InnerText.Trim
                    Catch ex As Exception
                        Art_Pspecif = ""
                    End Try
                    Try
                        Art_PezziC = DatiArtNode("PEZZI_CONF").InnerText.Trim
                    Catch ex As Exception
                        Art_PezziC = ""
                    End Try
                    Try
                        Art_Decimali = DatiArtNode("NUM_DEC").InnerText.Trim
                    Catch ex As Exception
                        Art_Decimali = ""
                    End Try
                    Try
                        Art_Conto = DatiArtNode("CONTO").InnerText.Trim
                    Catch ex As Exception
                        Art_Conto = ""
                    End Try
                    Try
                        Art_Obsoleto = DatiArtNode("OBSOLETO").InnerText.Trim
                    Catch ex As Exception
                        Art_Obsoleto = ""
                    End Try
                    Try
                        Art_Fitofarmaco = DatiArtNode("FITOFARM").InnerText.Trim
                    Catch ex As Exception
                        Art_Fitofarmaco = ""
                    End Try
                    Try
                        Art_FitoNreg = DatiArtNode("FITONREG").InnerText.Trim
                    Catch ex As Exception
                        Art_FitoNreg = ""
                    End Try
                    Try
                        Art_FitoDreg = DatiArtNode("FITODREG").InnerText.Trim
                    Catch ex As Exception
                        Art_FitoDreg = ""
                    End Try
                    Try
                        Art_Produttore = DatiArtNode("PRODUTTORE").InnerText.Trim
                    Catch ex As Exception
                        Art_Produttore = ""
                    End Try
                    Try
                        Art_IVA = DatiArtNode("IVA").InnerText.Trim
                    Catch ex As Exception
                        Art_IVA = ""
                    End Try

                    ' The file carries no archive price, so PrezzoART starts empty for DATI_ART
                    ' lines; only the article lookups further on can fill it.
                    Art_PrezzoArt = ""

                    ' When a NETTO value is present, empty VAT codes fall back to AAA_Aliq, the
                    ' sGblCodIva value captured before loading. Art_IVA from DATI_ART gets the
                    ' same default.
                    If xs_IVA = "" And xs_Netto <> "" Then
                        xs_IVA = AAA_Aliq
                    End If
                    If Art_IVA = "" And xs_Netto <> "" Then
                        Art_IVA = AAA_Aliq
                    End If

                Else
                    ' An empty DATI_ART element, like a missing one in the Else below, clears
                    ' every article field. These variables live for the whole loop, so without
                    ' this nothing would stop the previous RIGA's values carrying over.
                    Art_MarcaTxt = ""
                    Art_CodArt = ""
                    Art_CodBarre = ""
                    Art_DesArt = ""
                    Art_DescrMarca = ""
                    Art_PrezzoArt = ""
                    Art_UnMis = ""
                    Art_UnMis2 = ""
                    Art_Rapporto = ""
                    Art_UnMis3 = ""
                    Art_Pspecif = ""
                    Art_PezziC = ""
                    Art_Decimali = ""
                    Art_Conto = ""
                    Art_Obsoleto = ""
                    Art_Fitofarmaco = ""
                    Art_FitoNreg = ""
                    Art_FitoDreg = ""
                    Art_Produttore = ""
                    Art_IVA = ""
                End If

            Else
                Art_MarcaTxt = ""
                Art_CodArt = ""
                Art_CodBarre = ""
                Art_DesArt = ""
                Art_DescrMarca = ""
                Art_PrezzoArt = ""
                Art_UnMis = ""
                Art_UnMis2 = ""
                Art_Rapporto = ""
                Art_UnMis3 = ""
                Art_Pspecif = ""
                Art_PezziC = ""
                Art_Decimali = ""
                Art_Conto = ""
                Art_Obsoleto = ""
                Art_Fitofarmaco = ""
                Art_FitoNreg = ""
                Art_FitoDreg = ""
                Art_Produttore = ""
                Art_IVA = ""
            End If

            ' METEL results are reset for every line and are filled only by the ARTICOLI_TEMP
            ' queries. An empty Art_PrezzoMetel is later the signal that METEL prices still have
            ' to be fetched.
            Art_PrezzoMetel = ""
            Art_NumLiST = ""
            Art_DecLisT = ""
            Art_EanMet = ""

            'Cerco il nodo DATI_ART_METEL per poter inserire eventuali informazioni (es. Farmaco) nella tabella apposita
            MetelNode = Node.Item("DATI_ART_METEL")
            ' From DATI_ART_METEL, SIGLA_MET is kept in Art_MARCHIO and CODICE_MET in
            ' Art_CODICE_1C. Both must be non-empty for any METEL lookup. Art_SIGLA is cleared in
            ' every branch here and is set only from an ARTICOLI_TEMP row.
            If MetelNode Is Nothing = False Then
                If MetelNode.HasChildNodes = True Then
                    Try
                        Art_MARCHIO = MetelNode("SIGLA_MET").InnerText.Trim
                    Catch ex As Exception
                        Art_MARCHIO = ""
                    End Try
                    Try
                        Art_CODICE_1C = MetelNode("CODICE_MET").InnerText.Trim
                    Catch ex As Exception
                        Art_CODICE_1C = ""
                    End Try
                    Art_CODICE_1C = Trim(Art_CODICE_1C)

                    Art_SIGLA = ""
                    Art_MARCHIO = Trim(Art_MARCHIO)

                Else
                    Art_SIGLA = ""
                    Art_CODICE_1C = ""
                    Art_MARCHIO = ""
                End If

            Else
                Art_SIGLA = ""
                Art_CODICE_1C = ""
                Art_MARCHIO = ""
            End If

            ' Per-line lookup state: the variables ending in T collect what the article search
            ' finds, and they are copied into the Art_* fields only if a search runs. Art_PREZZO
            ' restarts at 0 and Art_MOLT_PREZZO at 1 for each line.
            Artt_TrovatoSuArtConv = False
            xsStato = ""
            Art_MarcaT = ""
            Art_DescrMarcaT = ""
            Art_CodArtT = ""
            Art_DesArtT = ""
            Art_UnMisTxt = ""
            Art_PrezzoS = ""
            Art_DecimaliTxt = ""
            Art_PREZZO = 0
            Art_MOLT_PREZZO = 1

            ' The archive search runs when the file gives an article code or a METEL code. Lines
            ' with neither keep the DATI_ART values and an empty Stato. Each archive query of the
            ' cascade accepts only exactly one row. A code shared by two articles, such as the
            ' same ARTICOLO under two brands with no MARCA in the file, falls through to the next
            ' attempt.
            If xs_Articolo <> "" Or Art_CODICE_1C <> "" Then

                ' Cerco con i dati letti dal file
                sSQL = "SELECT * " &
                        "FROM ARTICOLI  "
                ' First attempt: the company's own article code and, when the file has one, the
                ' brand, limited to articles with NON_USARE = 0.
                sSQL = sSQL & " WHERE ARTICOLO = " & T2DB(xs_Articolo)
                If xs_Marca <> "" Then sSQL = sSQL & " AND MARCA = " & T2DB(xs_Marca)
                sSQL = sSQL & " AND NON_USARE = 0 "

                CreaRsAdo(sSQL, eConGest, False)
                If dtAdo.Rows.Count = 1 Then
                    Artt_TrovatoSuArtConv = True
                    Art_NonUsare = ""
                    ' The state text is built from a list of reasons, and obsolescence is the only
                    ' one. A match therefore reads either "Art OK" or "Art AGG: , Obsoleto", with
                    ' the leading separator kept.
                    If DB2B(dtAdo, 0, "NON_USARE") = True Then
                        Art_NonUsare = Art_NonUsare & ", Obsoleto"
                    End If
                    If Art_NonUsare = "" Then
                        xsStato = "Art OK"
                    Else
                        xsStato = "Art AGG: " & Art_NonUsare
                    End If

                    ' Every matching branch copies the same six fields: brand, code, description,
                    ' unit, the list price through dbN2TP with "2", and the decimal count.
                    Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                    Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                    Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                    Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                    Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                    Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                Else
                    Artt_TrovatoSuArtConv = False
                End If
                dtAdo.Dispose()

                ' Cerco con i dati letti dal file
                If Artt_TrovatoSuArtConv = False Then

                    ' The second attempt repeats the first without the NON_USARE filter. An
                    ' obsolete article with that code is therefore accepted and flagged "Art AGG:
                    ' , Obsoleto".
                    sSQL = "Select * " &
                            "FROM ARTICOLI  "
                    sSQL = sSQL & " WHERE ARTICOLO = " & T2DB(xs_Articolo)

                    If xs_Marca <> "" Then sSQL = sSQL & " And MARCA = " & T2DB(xs_Marca)

                    CreaRsAdo(sSQL, eConGest, False)
                    If dtAdo.Rows.Count = 1 Then
                        Artt_TrovatoSuArtConv = True
                        Art_NonUsare = ""
                        If DB2B(dtAdo, 0, "NON_USARE") = True Then
                            Art_NonUsare = Art_NonUsare & ", Obsoleto"
                        End If
                        If Art_NonUsare = "" Then
                            xsStato = "Art OK"
                        Else
                            xsStato = "Art AGG: " & Art_NonUsare
                        End If

                        Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                        Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                        Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                        Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                        Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                        Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                    Else
                        Artt_TrovatoSuArtConv = False
                    End If

                End If


                ' The third and fourth attempts look the file code up in ARTIFORN and the file
                ' brand in MARCAFORN, first among active articles and then among all. The state
                ' text gains the prefix "(Art e Marca forn)".
                If Artt_TrovatoSuArtConv = False Then

                    sSQL = "SELECT * " &
                            "FROM ARTICOLI  "
                    sSQL = sSQL & " WHERE ARTIFORN = " & T2DB(xs_Articolo)
                    If xs_Marca <> "" Then sSQL = sSQL & " AND MARCAFORN = " & T2DB(xs_Marca)
                    sSQL = sSQL & " AND NON_USARE = 0 "

                    CreaRsAdo(sSQL, eConGest, False)
                    If dtAdo.Rows.Count = 1 Then
                        Artt_TrovatoSuArtConv = True
                        Art_NonUsare = ""
                        If DB2B(dtAdo, 0, "NON_USARE") = True Then
                            Art_NonUsare = Art_NonUsare & ", Obsoleto"
                        End If
                        If Art_NonUsare = "" Then
                            xsStato = "(Art e Marca forn) Art OK  "
                        Else
                            xsStato = "(Art e Marca forn) Art AGG: " & Art_NonUsare
                        End If

                        Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                        Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                        Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                        Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                        Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                        Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                    Else
                        Artt_TrovatoSuArtConv = False
                    End If
                    dtAdo.Dispose()

                End If

                If Artt_TrovatoSuArtConv = False Then

                    sSQL = "SELECT * " &
                            "FROM ARTICOLI  "
                    sSQL = sSQL & " WHERE ARTIFORN = " & T2DB(xs_Articolo)
                    If xs_Marca <> "" Then sSQL = sSQL & " AND MARCAFORN = " & T2DB(xs_Marca)

                    CreaRsAdo(sSQL, eConGest, False)
                    If dtAdo.Rows.Count = 1 Then
                        Artt_TrovatoSuArtConv = True
                        Art_NonUsare = ""
                        If DB2B(dtAdo, 0, "NON_USARE") = True Then
                            Art_NonUsare = Art_NonUsare & ", Obsoleto"
                        End If
                        If Art_NonUsare = "" Then
                            xsStato = "(Art e Marca forn) Art OK  "
                        Else
                            xsStato = "(Art e Marca forn) Art AGG: " & Art_NonUsare
                        End If

                        Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                        Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                        Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                        Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                        Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                        Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                    Else
                        Artt_TrovatoSuArtConv = False
                    End If
                    dtAdo.Dispose()

                End If

                ' The fifth and sixth attempts go through ARTICOLI_FORN, matching ART_FORN for
                ' this supplier only; when no supplier was found, the filter is FORNITORE = 0. The
                ' file brand is not used here. Active articles are tried before all articles.
                If Artt_TrovatoSuArtConv = False Then

                    sSQL = "SELECT B.MARCA, B.ARTICOLO, B.DESC_ART, B.UNITA_MIS, B.PREZZO_LIST, B.NUM_DEC, B.NON_USARE " &
                            "FROM ARTICOLI_FORN AS A INNER JOIN ARTICOLI AS B ON A.MARCA = B.MARCA AND A.ARTICOLO = B.ARTICOLO  "
                    sSQL = sSQL & " WHERE A.ART_FORN = " & T2DB(xs_Articolo)
                    sSQL = sSQL & " AND   A.FORNITORE = " & xnCodFornDDT
                    sSQL = sSQL & " AND B.NON_USARE = 0 "

                    CreaRsAdo(sSQL, eConGest, False)
                    If dtAdo.Rows.Count = 1 Then
                        Artt_TrovatoSuArtConv = True
                        Art_NonUsare = ""
                        If DB2B(dtAdo, 0, "NON_USARE") = True Then
                            Art_NonUsare = Art_NonUsare & ", Obsoleto"
                        End If
                        If Art_NonUsare = "" Then
                            xsStato = "(Art e Marca forn) Art OK  "
                        Else
                            xsStato = "(Art e Marca forn) Art AGG: " & Art_NonUsare
                        End If

                        Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                        Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                        Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                        Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                        Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                        Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                    Else
                        Artt_TrovatoSuArtConv = False
                    End If
                    dtAdo.Dispose()

                End If

                If Artt_TrovatoSuArtConv = False Then

                    sSQL = "SELECT B.MARCA, B.ARTICOLO, B.DESC_ART, B.UNITA_MIS, B.PREZZO_LIST, B.NUM_DEC, B.NON_USARE " &
                            "FROM ARTICOLI_FORN AS A INNER JOIN ARTICOLI AS B ON A.MARCA = B.MARCA AND A.ARTICOLO = B.ARTICOLO  "
                    sSQL = sSQL & " WHERE A.ART_FORN = " & T2DB(xs_Articolo)
                    sSQL = sSQL & " AND   A.FORNITORE = " & xnCodFornDDT

                    CreaRsAdo(sSQL, eConGest, False)
                    If dtAdo.Rows.Count = 1 Then
                        Artt_TrovatoSuArtConv = True
                        Art_NonUsare = ""
                        If DB2B(dtAdo, 0, "NON_USARE") = True Then
                            Art_NonUsare = Art_NonUsare & ", Obsoleto"
                        End If
                        If Art_NonUsare = "" Then
                            xsStato = "(Art e Marca forn) Art OK  "
                        Else
                            xsStato = "(Art e Marca forn) Art AGG: " & Art_NonUsare
                        End If

                        Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                        Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                        Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                        Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                        Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                        Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                    Else
                        Artt_TrovatoSuArtConv = False
                    End If
                    dtAdo.Dispose()

                End If

                ' The seventh attempt runs only when the line has both METEL codes. It matches
                ' CODICE_MET against ARTIFORN and SIGLA_MET against SIGLAFORN, with no NON_USARE
                ' filter, and the state prefix is "(Art forn)".
                If Artt_TrovatoSuArtConv = False Then

                    If Art_CODICE_1C <> "" And Art_MARCHIO <> "" Then

                        sSQL = "SELECT * " &
                                "FROM ARTICOLI   "
                        sSQL = sSQL & " WHERE ARTIFORN = " & T2DB(Art_CODICE_1C)
                        sSQL = sSQL & " AND   SIGLAFORN = " & T2DB(Art_MARCHIO)

                        CreaRsAdo(sSQL, eConGest, False)
                        If dtAdo.Rows.Count = 1 Then
                            Artt_TrovatoSuArtConv = True
                            Art_NonUsare = ""
                            If DB2B(dtAdo, 0, "NON_USARE") = True Then
                                Art_NonUsare = Art_NonUsare & ", Obsoleto"
                            End If
                            If Art_NonUsare = "" Then
                                xsStato = "(Art forn) Art OK  "
                            Else
                                xsStato = "(Art forn) Art AGG: " & Art_NonUsare
                            End If

                            Art_MarcaT = DBT2T(dtAdo, 0, "MARCA")
                            Art_CodArtT = DBT2T(dtAdo, 0, "ARTICOLO")
                            Art_DesArtT = DBT2T(dtAdo, 0, "DESC_ART")
                            Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                            Art_PrezzoS = dbN2TP(dtAdo, 0, "PREZZO_LIST", "2")
                            Art_DecimaliTxt = DBT2T(dtAdo, 0, "NUM_DEC")
                            Art_IVA = DBT2T(dtAdo, 0, "COD_IVA")
                        Else
                            Artt_TrovatoSuArtConv = False
                        End If
                        dtAdo.Dispose()

                    End If

                End If

                ' Non trovato, provo su temporaneo
                If Artt_TrovatoSuArtConv = False Then

                    Art_DescrMarcaT = ""

                    ' The METEL archive is read on eConMETELDBF. ORDER BY VARIAZIONE DESC plus
                    ' taking row 0 means the newest variation wins, and unlike the archive queries
                    ' several rows are accepted. Without both METEL codes the line is marked "Art
                    ' NON TROVATO", and the file's own brand, code, description, unit and price
                    ' are shown instead.
                    If Art_CODICE_1C <> "" And Art_MARCHIO <> "" Then

                        sSQL = "SELECT * " &
                                "FROM ARTICOLI_TEMP   "
                        sSQL = sSQL & " WHERE PRODOTTO = " & T2DB(Art_CODICE_1C)
                        sSQL = sSQL & " AND   MARCHIO = " & T2DB(Art_MARCHIO)
                        sSQL = sSQL & " ORDER BY VARIAZIONE DESC "

                        CreaRsAdo(sSQL, eConMETELDBF, False)
                        Art_MarcaT = ""
                        If dtAdo.Rows.Count > 0 Then
                            Art_IDLISTINO = dbN2N(dtAdo, 0, "IDLISTINO")

                            Art_DesArtT = DBT2T(dtAdo, 0, "DESCRIZIONE")

                            Art_EanMet = DBT2T(dtAdo, 0, "EAN")
                            Art_UnMisTxt = DBT2T(dtAdo, 0, "UNITA_MIS")
                            Art_CodArtT = Art_CODICE_1C
                            Art_MARCHIO = DBT2T(dtAdo, 0, "MARCHIO")
                            Art_SIGLA = DBT2T(dtAdo, 0, "SIGLA")
                            ' PREZZO_PUBBLICO is divided by MOLT_PREZZO to get a unit price with 4
                            ' decimals; a multiplier of 0 leaves the price undivided with 2
                            ' decimals. For example, 125.00 with multiplier 10 gives 12.5000. The
                            ' result fills both the archive price column and the METEL price.
                            Art_PREZZO = dbN2N(dtAdo, 0, "PREZZO_PUBBLICO")
                            Art_MOLT_PREZZO = dbN2N(dtAdo, 0, "MOLT_PREZZO")

                            If Art_MOLT_PREZZO = 0 Then
                                Art_PrezzoS = N2T(Art_PREZZO, 2)
                            Else
                                Art_PrezzoS = N2T(Art_PREZZO / Art_MOLT_PREZZO, 4)
                            End If
                            Art_PrezzoMetel = Art_PrezzoS

                            ' TAB_MARCHEPROD maps a METEL producer code and brand to a company
                            ' brand. If exactly one mapping exists, its brand and description are
                            ' used. Otherwise Art_MarcaT stays empty and the block below creates
                            ' what is missing.
                            sSQL = "SELECT MARCA, DESCRIZIONE FROM TAB_MARCHEPROD "
                            sSQL = sSQL & " WHERE SIGLAPROD = " & T2DB(Art_SIGLA)
                            sSQL = sSQL & " AND   MARCAPROD = " & T2DB(Art_MARCHIO)
                            CreaRsAdo2(sSQL, eConGest)
                            If dtAdo2.Rows.Count = 1 Then
                                Art_MarcaT = DBT2T(dtAdo2, 0, "MARCA")
                                Art_DescrMarcaT = DBT2T(dtAdo2, 0, "DESCRIZIONE")
                            End If
                            dtAdo2.Dispose()

                            ' The list header is looked up only for a non-zero IDLISTINO.
                            ' DECORRENZA is rearranged with Mid from year, month, day positions
                            ' into day/month/year, so a value shaped YYYYMMDD becomes DD/MM/YYYY.
                            ' A shorter value just yields shorter pieces, since Mid does not fail
                            ' past the end of a string.
                            Art_NumLiST = ""
                            Art_DecLisT = ""
                            If Art_IDLISTINO <> 0 Then
                                sSQL = "Select * " &
                                        "FROM ARTICOLI_TEMP_TES "
                                sSQL = sSQL & " WHERE IDLISTINO = " & Str(Art_IDLISTINO)
                                CreaRsAdo2(sSQL, eConMETELDBF)
                                If dtAdo2.Rows.Count = 1 Then
                                    Art_NumLiST = DBT2T(dtAdo2, 0, "N_LISTINO")
                                    Art_DecLisT = Mid(DBT2T(dtAdo2, 0, "DECORRENZA"), 7, 2) & "/" & Mid(DBT2T(dtAdo2, 0, "DECORRENZA"), 5, 2) & "/" & Mid(DBT2T(dtAdo2, 0, "DECORRENZA"), 1, 4)
                                End If
                                dtAdo2.Dispose()
                            End If

                            ' With no mapping, the METEL brand itself becomes the company brand.
                            ' If TAB_MARCHE already has that code, only its description is taken.
                            ' Otherwise a new TAB_MARCHE row is inserted, described by the
                            ' PRODUTTORI entry for the producer code. In both cases a
                            ' TAB_MARCHEPROD row is then inserted, so the next load of the same
                            ' brand finds the mapping at the first query.
                            If Art_MarcaT = "" Then
                                sSQL = "Select * FROM TAB_MARCHE WHERE CODICE = " & T2DB(Art_MARCHIO)
                                CreaRsAdo2(sSQL, eConGest)
                                If dtAdo2.Rows.Count > 0 Then
                                    Art_MarcaT = Art_MARCHIO
                                    Art_DescrMarcaT = DBT2T(dtAdo2, 0, "DESCRIZIONE")
                                    dtAdo2.Dispose()
                                Else
                                    dtAdo2.Dispose()
                                    Art_MarcaT = Art_MARCHIO
                                    Art_DescrMarcaT = ""
                                    sSQL = "Select DESC_PRODUTTORE FROM PRODUTTORI WHERE SIGLA = " & T2DB(Art_SIGLA)
                                    CreaRsAdo2(sSQL, eConMETELDBF)
                                    If dtAdo2.Rows.Count = 1 Then
                                        Art_DescrMarcaT = DBT2T(dtAdo2, 0, "DESC_PRODUTTORE")
                                    End If
                                    dtAdo2.Dispose()

                                    ' The producer description is tagged with the brand when the
                                    ' two codes differ. Producer "AB" described as "Produttore"
                                    ' with brand "CD" gives "Produttore (CD)". The text is then
                                    ' cut to its first 40 characters.
                                    If Art_DescrMarcaT <> "" Then
                                        If Art_SIGLA <> Art_MARCHIO Then
                                            Art_DescrMarcaT = Art_DescrMarcaT & " (" & Art_MARCHIO & ")"
                                        End If
                                    End If
                                    Art_DescrMarcaT = Mid(Art_DescrMarcaT, 1, 40)

                                    sSQL = "INSERT INTO TAB_MARCHE (CODICE, DESCRIZIONE, OBSOLETO ) VALUES ( "
                                    sSQL = sSQL & T2DB(Art_MarcaT) & ", "
                                    sSQL = sSQL & T2DB(Art_DescrMarcaT) & ", "
                                    sSQL = sSQL & " 0 ) "
                                    ' Each insert runs in its own DbTrIni and DbTrCommit pair on
                                    ' eConGest, so the brand row is committed before the mapping
                                    ' row is written.
                                    DbTrIni(eConGest)
                                    DbAgg(sSQL, eConGest)
                                    DbTrCommit(eConGest)
                                End If

                                sSQL = "INSERT INTO TAB_MARCHEPROD (SIGLAPROD, MARCAPROD, MARCA, DESCRIZIONE) VALUES ("
                                sSQL = sSQL & T2DB(Art_SIGLA) & ", "
                                sSQL = sSQL & T2DB(Art_MARCHIO) & ", "
                                sSQL = sSQL & T2DB(Art_MarcaT) & ", "
                                sSQL = sSQL & T2DB(Art_DescrMarcaT) & ") "
                                DbTrIni(eConGest)
                                DbAgg(sSQL, eConGest)
                                DbTrCommit(eConGest)
                            End If


                            ' A METEL match is marked "Art OK METEL", which later preselects the
                            ' insert action, since no archive query matched the line.
                            xsStato = "Art OK METEL"
                        Else
                            xsStato = "Art NON TROVATO"
                            Art_MarcaT = xs_Marca
                            Art_CodArtT = xs_Articolo
                            Art_DesArtT = xs_DescArticolo
                            Art_UnMisTxt = xs_UnMis
                            Art_PrezzoS = xs_Prezzo
                        End If
                        dtAdo.Dispose()

                    Else
                        xsStato = "Art NON TROVATO"
                        Art_MarcaT = xs_Marca
                        Art_CodArtT = xs_Articolo
                        Art_DesArtT = xs_DescArticolo
                        Art_UnMisTxt = xs_UnMis
                        Art_PrezzoS = xs_Prezzo
                    End If

                End If


                ' A line that matched an archive article but also carries METEL codes still gets
                ' the METEL price, EAN and list data, so the grid can compare both prices. After a
                ' METEL match, Art_PrezzoMetel is already set and this block is skipped.
                If Art_CODICE_1C <> "" And Art_MARCHIO <> "" And Art_PrezzoMetel = "" Then

                    sSQL = "SELECT * " &
                            "FROM ARTICOLI_TEMP   "
                    sSQL = sSQL & " WHERE PRODOTTO = " & T2DB(Art_CODICE_1C)
                    sSQL = sSQL & " AND   MARCHIO = " & T2DB(Art_MARCHIO)
                    sSQL = sSQL & " ORDER BY VARIAZIONE DESC "

                    CreaRsAdo(sSQL, eConMETELDBF, False)
                    If dtAdo.Rows.Count > 0 Then
                        Art_IDLISTINO = dbN2N(dtAdo, 0, "IDLISTINO")
                        Art_PREZZO = dbN2N(dtAdo, 0, "PREZZO_PUBBLICO")
                        Art_MOLT_PREZZO = dbN2N(dtAdo, 0, "MOLT_PREZZO")
                        If Art_MOLT_PREZZO = 0 Then
                            Art_PrezzoMetel = N2T(Art_PREZZO, 2)
                        Else
                            Art_PrezzoMetel = N2T(Art_PREZZO / Art_MOLT_PREZZO, 4)
                        End If
                        Art_EanMet = DBT2T(dtAdo, 0, "EAN")

                        sSQL = "SELECT MARCA, DESCRIZIONE FROM TAB_MARCHEPROD "
                        sSQL = sSQL & " WHERE SIGLAPROD = " & T2DB(Art_SIGLA)
                        sSQL = sSQL & " AND   MARCAPROD = " & T2DB(Art_MARCHIO)
                        CreaRsAdo2(sSQL, eConGest)
                        If dtAdo2.Rows.Count = 1 Then
                            Art_MarcaT = DBT2T(dtAdo2, 0, "MARCA")
                            Art_DescrMarcaT = DBT2T(dtAdo2, 0, "DESCRIZIONE")
                        End If
                        dtAdo2.Dispose()

                        Art_NumLiST = ""
                        Art_DecLisT = ""
                        If Art_IDLISTINO <> 0 Then
                            sSQL = "Select * " &
                                    "FROM ARTICOLI_TEMP_TES "
                            sSQL = sSQL & " WHERE IDLISTINO = " & Str(Art_IDLISTINO)
                            CreaRsAdo2(sSQL, eConMETELDBF)
                            If dtAdo2.Rows.Count = 1 Then
                                Art_NumLiST = DBT2T(dtAdo2, 0, "N_LISTINO")
                                Art_DecLisT = Mid(DBT2T(dtAdo2, 0, "DECORRENZA"), 7, 2) & "/" & Mid(DBT2T(dtAdo2, 0, "DECORRENZA"), 5, 2) & "/" & Mid(DBT2T(dtAdo2, 0, "DECORRENZA"), 1, 4)
                            End If
                            dtAdo2.Dispose()
                        End If

                    End If
                    dtAdo.Dispose()

                End If

                ' If no brand description was found along the way, it is read from TAB_MARCHE by
                ' the brand code; with no row it stays empty.
                If Art_DescrMarcaT = "" And Art_MarcaT <> "" Then
                    sSQL = "Select DESCRIZIONE FROM TAB_MARCHE WHERE CODICE = " & T2DB(Art_MarcaT)
                    CreaRsAdo(sSQL, eConGest, False)
                    If dtAdo.Rows.Count > 0 Then
                        Art_DescrMarcaT = DBT2T(dtAdo, 0, "DESCRIZIONE")
                    End If
                    dtAdo.Dispose()
                End If

                'Assegno alle variabili di processo del documento le informazioni trovate sull'archivio articoli
                Art_MarcaTxt = Art_MarcaT
                ' The search results replace the DATI_ART values. The barcode is cleared, NUM_DEC
                ' defaults to 2, and the unit defaults to NR before transcoding. The secondary
                ' units, ratio, specific weight, pieces, account and obsolete flag are cleared,
                ' while the Fito* fields and producer from DATI_ART are kept. Art_IVA takes the
                ' line's VAT code, replacing any code read earlier.
                Art_DescrMarca = Art_DescrMarcaT
                Art_CodArt = Art_CodArtT
                Art_CodBarre = ""
                Art_DesArt = Art_DesArtT
                Art_PrezzoArt = Art_PrezzoS
                Art_Decimali = Art_DecimaliTxt
                If Art_Decimali = "" Then Art_Decimali = "2"

                Art_UnMis = IIf(Art_UnMisTxt <> "", Art_UnMisTxt, "NR")
                Art_UnMis = fTrascodificaUnitaMis(Art_UnMis)

                If Art_UnMis = "PCE" Then Art_UnMis = "PZ"

                Art_UnMis2 = ""
                Art_Rapporto = ""
                Art_UnMis3 = ""
                Art_Pspecif = ""
                Art_PezziC = ""
                Art_Conto = ""
                Art_Obsoleto = ""
                Art_IVA = xs_IVA

            Else

                ' Without any code the state stays empty, so an added row gets no icon and an
                ' empty action.
                xsStato = ""

            End If

            'Decodifico l'IVA fornita nel DDT con la Tabella PERIVA
            If Art_IVA <> "" Then
                ' The VAT code is checked in TAB_PERIVA first as a code, then as a rate. For
                ' example, "22" with no code 22 is read as 22.00 and matched on ALIQUOTA, and that
                ' row's CODICE replaces it. With neither match, Art_IVA becomes empty and falls
                ' back to sGblCodIva when the row is built.
                sSQL = "SELECT * FROM TAB_PERIVA WHERE CODICE = " & T2DB(Art_IVA)
                CreaRsAdo(sSQL, 1, False)

                If dtAdo.Rows.Count = 0 Then
                    dtAdo.Dispose()
                    'Provo a cercare sulla base dell'aliquota convertita
                    sSQL = "SELECT * FROM TAB_PERIVA WHERE ALIQUOTA = " & N2DB(TP2N(Art_IVA, "2"), "2")
                    CreaRsAdo(sSQL, 1, False)
                    If dtAdo.Rows.Count = 0 Then
                        'Ancora niente, lo metto IVA vuoto, e prendo quella di default in seguito
                        Art_IVA = ""
                    Else
                        Art_IVA = DBT2T(dtAdo, 0, "CODICE")
                    End If
                    dtAdo.Dispose()
                Else
                    dtAdo.Dispose()
                End If

            End If

            ' A revenue account is looked up only when the line has a brand or code and no account
            ' yet. Lines that went through the archive search had their account cleared, so they
            ' always run this query. The account must be the single row with CONT_AUT RIC and
            ' TIPO_CONTO R; zero or several rows leave it empty.
            If (xs_Marca <> "" Or xs_Articolo <> "") And Art_Conto = "" Then
                sSQL = "SELECT * " &
                        "FROM TAB_PIANO_CONTI "
                sSQL = sSQL & " WHERE CONT_AUT = " & T2DB("RIC")
                sSQL = sSQL & " AND   TIPO_CONTO  = " & T2DB("R")
                CreaRsAdo2(sSQL, eConGest)
                If dtAdo2.Rows.Count = 1 Then
                    Art_Conto = DBT2T(dtAdo2, 0, "CODICE")
                End If
                dtAdo2.Dispose()

            End If

            ' Lines with no brand, code and description are skipped entirely: they get no table
            ' row and no grid row, though the progress bar still advances.
            If xs_Marca <> "" Or xs_Articolo <> "" Or xs_DescArticolo <> "" Then

                drDDT = dtDDT.NewRow()
                drDDT("Stato") = xsStato
                drDDT("Marca") = xs_Marca
                drDDT("Articolo") = xs_Articolo
                drDDT("DescArticolo") = xs_DescArticolo
                drDDT("UnMis") = xs_UnMis

                ' Quantity and price are parsed with as many decimals as ControllaDecimali reports
                ' for their text, at least 2. Prezzo_DDT, used only for the price icon, is parsed
                ' separately with 2 decimals.
                xs_Decimali = ControllaDecimali(xs_Qta)
                If Val(xs_Decimali) < 2 Then
                    xs_Decimali = "2"
                End If
                drDDT("Qta") = TP2N(xs_Qta, xs_Decimali)

                xs_Decimali = ControllaDecimali(xs_Prezzo)
                If Val(xs_Decimali) < 2 Then
                    xs_Decimali = "2"
                End If
                drDDT("Prezzo") = TP2N(xs_Prezzo, xs_Decimali)
                Prezzo_DDT = TP2N(xs_Prezzo, "2")

                ' Discounts are stored as positive percentages: a file value of -10 becomes 10.
                drDDT("Sc1") = TP2N(xs_Sc1, 2)
                If drDDT("Sc1") < 0 Then
                    drDDT("Sc1") = drDDT("Sc1") * (-1)
                End If

                drDDT("Sc2") = TP2N(xs_Sc2, 2)
                If drDDT("Sc2") < 0 Then
                    drDDT("Sc2") = drDDT("Sc2") * (-1)
                End If

                drDDT("Sc3") = TP2N(xs_Sc3, 2)
                If drDDT("Sc3") < 0 Then
                    drDDT("Sc3") = drDDT("Sc3") * (-1)
                End If

                ' PrScon uses the decimal count of the price, still held in xs_Decimali. The
                ' totals are then filled by priority: a NETTO in the file wins, then PREZZO_SC,
                ' then the three discounts, then the plain price.
                drDDT("PrScon") = TP2N(xs_PrezzoScont, xs_Decimali)
                If xs_Netto <> "" Then
                    drDDT("Netto") = TP2N(xs_Netto, 2)
                    ' When the file gives only a total, the unit price is derived from it with
                    ' Art_Decimali decimals. NETTO 45 over Qta 4 gives 11.25 for both Prezzo and
                    ' PrScon. With Qta 0 the whole total is used as the unit price, avoiding a
                    ' division by zero.
                    If drDDT("PrScon") = 0 And drDDT("Prezzo") = 0 Then
                        If drDDT("Qta") <> 0 Then
                            PrezzoScont = Arr(CDec(drDDT("Netto") / drDDT("Qta")), Art_Decimali, "5")
                        Else
                            PrezzoScont = drDDT("Netto")
                        End If
                        drDDT("PrScon") = PrezzoScont
                        drDDT("Prezzo") = PrezzoScont
                    End If
                ElseIf xs_PrezzoScont <> "" Then
                    ' With only a discounted price, the total is PrScon times Qta at 2 decimals;
                    ' 12.50 times 3 gives 37.50.
                    drDDT("Netto") = Arr(drDDT("PrScon") * drDDT("Qta"), 2, "5")
                ElseIf xs_Sc1 <> "" Or xs_Sc2 <> "" Or xs_Sc3 <> "" Then
                    xs_Decimali = ControllaDecimali(xs_Prezzo)
                    If Val(xs_Decimali) < 2 Then
                        xs_Decimali = "2"
                    End If
                    ' Discounts cascade, each applied to the price already discounted. 100 with
                    ' 10, 5 and 0 gives 90, then 85.5, then 85.5, and with Qta 3 the total is
                    ' 256.50.
                    PrezzoScont = drDDT("Prezzo") - (drDDT("Prezzo") * drDDT("Sc1") / 100)
                    PrezzoScont = PrezzoScont - (PrezzoScont * drDDT("Sc2") / 100)
                    PrezzoScont = PrezzoScont - (PrezzoScont * drDDT("Sc3") / 100)
                    drDDT("PrScon") = Arr(PrezzoScont, xs_Decimali, "5")
                    drDDT("Netto") = Arr(drDDT("PrScon") * drDDT("Qta"), 2, "5")
                Else
                    ' With no discount data, the discounted price equals the price and the total
                    ' is price times quantity.
                    drDDT("PrScon") = drDDT("Prezzo")
                    drDDT("Netto") = Arr(drDDT("PrScon") * drDDT("Qta"), 2, "5")
                End If
                ' The line VAT repeats the default fallback, so CodIva is empty only if sGblCodIva
                ' is.
                If xs_IVA = "" Then
                    xs_IVA = sGblCodIva
                End If
                drDDT("CodIva") = xs_IVA
                drDDT("CodBarreART") = Art_CodBarre
                drDDT("CodBarreMETEL") = Art_EanMet
                drDDT("ArticoloART") = Art_CodArt
                drDDT("DescArtART") = Art_DesArt
                drDDT("MarcaART") = Art_MarcaTxt
                drDDT("MarchioART") = Art_MARCHIO
                drDDT("SiglaART") = Art_SIGLA
                drDDT("DescMarcaART") = Art_DescrMarca
                drDDT("PrezzoART") = Art_PrezzoArt
                drDDT("PrezzoMETEL") = Art_PrezzoMetel
                ' List prices for the comparison icon; a list price reading as 0 is treated by the
                ' check below as absent.
                Prezzo_Listino = TP2N(Art_PrezzoArt, "2")
                Prezzo_ListinoAlternativo = TP2N(Art_PrezzoMetel, "2")
                drDDT("UnMisART") = Art_UnMis
                drDDT("UnMis2ART") = Art_UnMis2

                ' Ratio and specific weight keep the decimals their text shows, at least 2, while
                ' pieces per pack always uses 2.
                xs_Decimali = ControllaDecimali(Art_Rapporto)
                If Val(xs_Decimali) < 2 Then
                    xs_Decimali = "2"
                End If
                drDDT("RapportoART") = TP2N(Art_Rapporto, xs_Decimali)

                drDDT("UnMis3ART") = Art_UnMis3

                xs_Decimali = ControllaDecimali(Art_Pspecif)
                If Val(xs_Decimali) < 2 Then
                    xs_Decimali = "2"
                End If
                drDDT("PesoSpecifART") = TP2N(Art_Pspecif, xs_Decimali)
                drDDT("PezziConfART") = TP2N(Art_PezziC, 2)
                drDDT("NumDecART") = Art_Decimali
                drDDT("ContoART") = Art_Conto
                drDDT("ObsoletoART") = Art_Obsoleto
                drDDT("FitofarmacoART") = Art_Fitofarmaco
                drDDT("FitoNregART") = Art_FitoNreg
                drDDT("FitoDregART") = Art_FitoDreg
                drDDT("ProduttoreART") = Art_Produttore
                ' The archive VAT code defaults to sGblCodIva when neither the file nor TAB_PERIVA
                ' gave one.
                If Art_IVA = "" Then
                    Art_IVA = sGblCodIva
                End If
                drDDT("CodIvaART") = Art_IVA
                drDDT("NumListMETEL") = Art_NumLiST
                drDDT("DecListMETEL") = Art_DecLisT

                ' The table row is added first, and the grid row is then filled from drDDT, so
                ' both hold the same values for their shared columns.
                dtDDT.Rows.Add(drDDT)

                ' Only the exact states "Art OK METEL", "Art OK", "Art NON TROVATO" and empty get
                ' an explicit action here. METEL matches and unfound articles default to insert.
                ' Prefixed states such as "(Art e Marca forn) Art OK  " and the "Art AGG" ones
                ' match no branch, so their Img and Azione cells stay unset.
                r = dgDDT.Rows.Add()
                If drDDT("Stato") = "Art OK METEL" Then
                    dgDDT.Rows().Item(r).Cells("Img").Value = ImageList1.Images(0)
                    dgDDT.Rows().Item(r).Cells("Azione").Value = sC_Inse
                ElseIf drDDT("Stato") = "Art OK" Then
                    dgDDT.Rows().Item(r).Cells("Img").Value = ImageList1.Images(0)
                    dgDDT.Rows().Item(r).Cells("Azione").Value = ""
                ElseIf drDDT("Stato") = "Art NON TROVATO" Then
                    dgDDT.Rows().Item(r).Cells("Img").Value = ImageList1.Images(1)
                    dgDDT.Rows().Item(r).Cells("Azione").Value = sC_Inse
                ElseIf drDDT("Stato") = "" Then
                    dgDDT.Rows().Item(r).Cells("Azione").Value = ""
                End If

                ' Values are copied from drDDT rather than from the local strings, so the grid
                ' shows the parsed Decimal values.
                dgDDT.Rows().Item(r).Cells("Stato").Value = drDDT("Stato")
                dgDDT.Rows().Item(r).Cells("Marca").Value = drDDT("Marca")
                dgDDT.Rows().Item(r).Cells("Articolo").Value = drDDT("Articolo")
                dgDDT.Rows().Item(r).Cells("DescArticolo").Value = drDDT("DescArticolo")
                dgDDT.Rows().Item(r).Cells("UnMis").Value = drDDT("UnMis")
                dgDDT.Rows().Item(r).Cells("Qta").Value = drDDT("Qta")
                dgDDT.Rows().Item(r).Cells("Prezzo").Value = drDDT("Prezzo")
                ' The price icon compares the DDT price with the archive and METEL prices,
                ' skipping any that is 0. The lower-price check runs second and overwrites the
                ' higher-price icon. DDT 10.50 with archive 9.00 and METEL 11.00 first gets the
                ' higher icon, then ends with the lower one. If both checks are false, the cell
                ' stays empty.
                If Prezzo_Listino <> 0 Or Prezzo_ListinoAlternativo <> 0 Then
                    If (Prezzo_Listino <> 0 And Prezzo_DDT > Prezzo_Listino) Or (Prezzo_ListinoAlternativo <> 0 And Prezzo_DDT > Prezzo_ListinoAlternativo) Then
                        dgDDT.Rows().Item(r).Cells("StatoPrezzo").Value = ImageList1.Images(2)
                        dgDDT.Rows().Item(r).Cells("StatoPrezzo").ToolTipText = "Prezzo applicato nel DDT è superiore al prezzo del listino "
                    End If
                    If Prezzo_DDT < Prezzo_Listino Or Prezzo_DDT < Prezzo_ListinoAlternativo Then
                        dgDDT.Rows().Item(r).Cells("StatoPrezzo").Value = ImageList1.Images(3)
                        dgDDT.Rows().Item(r).Cells("StatoPrezzo").ToolTipText = "Prezzo applicato nel DDT è inferiore al prezzo del listino  "
                    End If
                End If

                dgDDT.Rows().Item(r).Cells("Sc1").Value = drDDT("Sc1")
                dgDDT.Rows().Item(r).Cells("Sc2").Value = drDDT("Sc2")
                dgDDT.Rows().Item(r).Cells("Sc3").Value = drDDT("Sc3")
                dgDDT.Rows().Item(r).Cells("PrScon").Value = drDDT("PrScon")
                dgDDT.Rows().Item(r).Cells("Netto").Value = drDDT("Netto")
                dgDDT.Rows().Item(r).Cells("CodIva").Value = drDDT("CodIva")
                dgDDT.Rows().Item(r).Cells("MarcaART").Value = drDDT("MarcaART")
                dgDDT.Rows().Item(r).Cells("DescMarcaART").Value = drDDT("DescMarcaART")
                dgDDT.Rows().Item(r).Cells("ArticoloART").Value = drDDT("ArticoloART")
                dgDDT.Rows().Item(r).Cells("DescArtART").Value = drDDT("DescArtART")

                dgDDT.Rows().Item(r).Cells("CodBarreART").Value = drDDT("CodBarreART")
                dgDDT.Rows().Item(r).Cells("CodBarreMETEL").Value = drDDT("CodBarreMETEL")
                dgDDT.Rows().Item(r).Cells("PrezzoART").Value = drDDT("PrezzoART")
                dgDDT.Rows().Item(r).Cells("PrezzoMETEL").Value = drDDT("PrezzoMETEL")
                dgDDT.Rows().Item(r).Cells("UnMisART").Value = drDDT("UnMisART")
                dgDDT.Rows().Item(r).Cells("UnMis2ART").Value = drDDT("UnMis2ART")
                dgDDT.Rows().Item(r).Cells("RapportoART").Value = drDDT("RapportoART")
                dgDDT.Rows().Item(r).Cells("UnMis3ART").Value = drDDT("UnMis3ART")
                dgDDT.Rows().Item(r).Cells("PesoSpecifART").Value = drDDT("PesoSpecifART")
                dgDDT.Rows().Item(r).Cells("PezziConfART").Value = drDDT("PezziConfART")
                dgDDT.Rows().Item(r).Cells("NumDecART").Value = drDDT("NumDecART")
                dgDDT.Rows().Item(r).Cells("ContoART").Value = drDDT("ContoART")
                dgDDT.Rows().Item(r).Cells("ObsoletoART").Value = drDDT("ObsoletoART")
                dgDDT.Rows().Item(r).Cells("FitofarmacoART").Value = drDDT("FitofarmacoART")
                dgDDT.Rows().Item(r).Cells("FitoNregART").Value = drDDT("FitoNregART")
                dgDDT.Rows().Item(r).Cells("FitoDregART").Value = drDDT("FitoDregART")
                dgDDT.Rows().Item(r).Cells("ProduttoreART").Value = drDDT("ProduttoreART")
                dgDDT.Rows().Item(r).Cells("CodIvaART").Value = drDDT("CodIvaART")
                dgDDT.Rows().Item(r).Cells("NumListMETEL").Value = drDDT("NumListMETEL")
                dgDDT.Rows().Item(r).Cells("DecListMETEL").Value = drDDT("DecListMETEL")

                ' Colours group the columns: white for Stato and editable cells, light cyan for
                ' data read from the DDT, light grey for archive data and light blue for METEL
                ' data.
                dgDDT.Rows().Item(r).Cells("Stato").Style.BackColor = Color.White
                dgDDT.Rows().Item(r).Cells("Marca").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Articolo").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("DescArticolo").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("UnMis").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Qta").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Prezzo").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("StatoPrezzo").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Sc1").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Sc2").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Sc3").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("PrScon").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("Netto").Style.BackColor = Color.LightCyan
                dgDDT.Rows().Item(r).Cells("CodIva").Style.BackColor = Color.LightCyan

                ' Sets per-row editability of the four article columns that the column-level
                ' settings leave open. With the use-existing action, only brand and code can be
                ' typed and the descriptions are locked. With insert, all four are editable. Any
                ' other action, including an unset one, locks all four.
                If dgDDT.Rows().Item(r).Cells("Azione").Value = sC_codEsist Then
                    dgDDT.Rows().Item(r).Cells("MarcaART").ReadOnly = False
                    dgDDT.Rows().Item(r).Cells("DescMarcaART").ReadOnly = True
                    dgDDT.Rows().Item(r).Cells("ArticoloART").ReadOnly = False
                    dgDDT.Rows().Item(r).Cells("DescArtART").ReadOnly = True
                    dgDDT.Rows().Item(r).Cells("MarcaART").Style.BackColor = Color.White
                    dgDDT.Rows().Item(r).Cells("DescMarcaART").Style.BackColor = Color.LightGray
                    dgDDT.Rows().Item(r).Cells("ArticoloART").Style.BackColor = Color.White
                    dgDDT.Rows().Item(r).Cells("DescArtART").Style.BackColor = Color.LightGray
                ElseIf dgDDT.Rows().Item(r).Cells("Azione").Value = sC_Inse Then
                    dgDDT.Rows().Item(r).Cells("MarcaART").ReadOnly = False
                    dgDDT.Rows().Item(r).Cells("DescMarcaART").ReadOnly = False
                    dgDDT.Rows().Item(r).Cells("ArticoloART").ReadOnly = False
                    dgDDT.Rows().Item(r).Cells("DescArtART").ReadOnly = False
                    dgDDT.Rows().Item(r).Cells("MarcaART").Style.BackColor = Color.White
                    dgDDT.Rows().Item(r).Cells("DescMarcaART").Style.BackColor = Color.White
                    dgDDT.Rows().Item(r).Cells("ArticoloART").Style.BackColor = Color.White
                    dgDDT.Rows().Item(r).Cells("DescArtART").Style.BackColor = Color.White
                Else
                    dgDDT.Rows().Item(r).Cells("MarcaART").ReadOnly = True
                    dgDDT.Rows().Item(r).Cells("DescMarcaART").ReadOnly = True
                    dgDDT.Rows().Item(r).Cells("ArticoloART").ReadOnly = True
                    dgDDT.Rows().Item(r).Cells("DescArtART").ReadOnly = True
                    dgDDT.Rows().Item(r).Cells("MarcaART").Style.BackColor = Color.LightGray
                    dgDDT.Rows().Item(r).Cells("DescMarcaART").Style.BackColor = Color.LightGray
                    dgDDT.Rows().Item(r).Cells("ArticoloART").Style.BackColor = Color.LightGray
                    dgDDT.Rows().Item(r).Cells("DescArtART").Style.BackColor = Color.LightGray
                End If

                dgDDT.Rows().Item(r).Cells("CodBarreART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("CodBarreMETEL").Style.BackColor = Color.LightBlue
                dgDDT.Rows().Item(r).Cells("PrezzoART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("PrezzoMETEL").Style.BackColor = Color.LightBlue
                dgDDT.Rows().Item(r).Cells("UnMisART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("UnMis2ART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("RapportoART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("UnMis3ART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("PesoSpecifART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("PezziConfART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("NumDecART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("ContoART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("ObsoletoART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("FitofarmacoART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("FitoNregART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("FitoDregART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("ProduttoreART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("CodIvaART").Style.BackColor = Color.LightGray
                dgDDT.Rows().Item(r).Cells("NumListMETEL").Style.BackColor = Color.LightBlue
                dgDDT.Rows().Item(r).Cells("DecListMETEL").Style.BackColor = Color.LightBlue

            End If

            tsPb1.Value += 1

        Next

        ' The Fito* columns are shown only when sGestFitofarm equals "SI"; any other value hides
        ' them.
        For Each col As DataGridViewColumn In dgDDT.Columns

            'Gestione fitofarmaci
            If col.Name = "FitofarmacoART" Or col.Name = "FitoNregART" Or col.Name = "FitoDregART" Then
                If sGestFitofarm = "SI" Then
                    dgDDT.Columns.Item(col.Index).Visible = True
                Else
                    dgDDT.Columns.Item(col.Index).Visible = False
                End If
            End If
        Next
        ' AutoResizeColumns runs after all rows exist so widths fit the content. The Azione column
        ' at index 2 is then set to 120, overriding its automatic width.
        dgDDT.AutoResizeColumns()

        dgDDT.Columns(2).Width = 120
        tsPb1.Visible = False

        tsLblFase.Text = "DDT letto correttamente, pronto per l'importazione"
        ' Header fields are filled only after the loop. CDate parses DATA_DOC with the current
        ' culture and raises an exception if it is not a date, after all rows have been loaded.
        txtNumDoc.Text = xnNumDoc
        txtDataDoc.Value = CDate(xdDataDoc)
        txtFornitore.Text = xsRagSocDDT
        txtPivaForn.Text = spPivaForn

        ' The XML stream is closed only here, so it stays open for the whole load.
        Art_File1.Close()
        ' Instructions for the three actions. vbCr breaks the label into lines and Space(5)
        ' indents each action line.
        lblAzione.Text = "Scegliere un'azione da eseguire per gli articoli non trovati (colonna Stato)" & vbCr &
                            Space(5) & "Con l'azione Inserisci gli articoli verranno inseriti utilizzando il codice del FORNITORE nella colonna ART. Marca  e ART. Codice articolo" & vbCr &
                            Space(5) & "Con l'azione Usa codice esistente specificare MANUALMENTE il codice nelle colonne ART. Marca e ART. Codice articolo (fare doppio clic nella cella per ricercare)." & vbCr &
                            Space(5) & "Con l'azione Scarta l'articolo non verrà preso in considerazione e non sarà importato."

        Cursor = Cursors.Default

    End Sub

End Class
