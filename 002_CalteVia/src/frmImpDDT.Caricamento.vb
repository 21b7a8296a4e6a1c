' Sets up a form for importing a purchase delivery document (DDT). On load it fills the
' document-type combo, restores the price-list update flag and a FITOFARMACI setting, and splits
' the pipe-separated sGblCommarea into mode, supplier, file name and a fourth field. The document
' itself loads on the first Activated event, guarded by bPrimaVolta. Unit-of-measure transcoding
' builds two parallel arrays at load, which fTrascodificaUnitaMis scans in order. sGblCommarea is
' shared state: it brings the start arguments in, and later carries a query to FrmListTab and the
' picked row back.
Imports System.Data.OleDb
Imports valvaNor
Imports valvaNor.Globale

Partial Public Class frmImpDDT
    Inherits System.Windows.Forms.Form

    Private Sub frmImpDDT_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim vRighe(-1) As String

        Me.Text = Me.Text & "   (Vers. " & Application.ProductVersion & ")"
        ' The translation arrays are built here, before the Activated handler loads any document.
        fleggiTrascodificaUnitaMis()

        cmbTipoDDT.Items.Clear()
        sSQL = "SELECT CODICE, DESCRIZIONE FROM TAB_TIPO_BOLLE "
        sSQL = sSQL & " WHERE MOVIMENTO = " & T2DB("DTA")
        CreaRsAdo(sSQL, 2, False)
        If dtAdo.Rows.Count > 0 Then
            iAdo = 0
            Do While iAdo < dtAdo.Rows.Count
                ' Each item reads "CODICE - DESCRIZIONE", and SelezionaElementoCombo matches the
                ' saved TIPO_DDT value against these items.
                cmbTipoDDT.Items.Add(DBT2T(dtAdo, iAdo, "CODICE") & " - " & DBT2T(dtAdo, iAdo, "DESCRIZIONE"))
                iAdo = iAdo + 1
            Loop
        End If

        Dim sTipoDDT As String
        sTipoDDT = GetMyIni("DDT_ACQUISTO", "TIPO_DDT")
        If Trim(sTipoDDT) <> "" Then
            SelezionaElementoCombo(cmbTipoDDT, sTipoDDT)
        End If
        Dim sAggiornaPrezzoListino As String
        sAggiornaPrezzoListino = LeggiParametro("DDT_ACQUISTO", "AGGIORNA_PREZZO_LISTINO")
        If Trim(sAggiornaPrezzoListino) = "" Then
            'Provo a leggerlo dal vecchio paramtro locale e in caso di insuccesso imposto NO
            sAggiornaPrezzoListino = GetMyIni("DDT_ACQUISTO", "AGG_PREZZO_LISTINO")
            If sAggiornaPrezzoListino = "" Then
                sAggiornaPrezzoListino = "NO"
            End If
            ' Writing the resolved value back means later loads find the parameter and skip the
            ' ini fallback.
            ScriviParametro("DDT_ACQUISTO", "AGGIORNA_PREZZO_LISTINO", sAggiornaPrezzoListino, "")
        End If
        ' Only "S" or "SI", in any case, checks the box, so "si" becomes "SI" and is checked,
        ' while "YES" leaves it unchecked.
        sAggiornaPrezzoListino = UCase(sAggiornaPrezzoListino)
        If sAggiornaPrezzoListino = "S" Then
            sAggiornaPrezzoListino = "SI"
        End If
        If sAggiornaPrezzoListino = "SI" Then
            k_aggiornaPrList.Checked = True
        Else
            k_aggiornaPrList.Checked = False
        End If

        tsLblFase.Text = ""

        sCodForn = ""
        sPivaForn = ""
        ' Needs at least four fields, or vRighe(3) throws. For "M|12345678901|f.xml|X" the trimmed
        ' second field has 11 characters, which is more than 6, so it is taken as the VAT number
        ' and sCodForn stays empty.
        vRighe = sGblCommarea.Split("|")
        sModalita = vRighe(0)
        If Len(Trim(vRighe(1))) > 6 Then
            sPivaForn = vRighe(1)
        Else
            sCodForn = vRighe(1)
        End If
        sNomeFile = vRighe(2)
        sCodTra = vRighe(3)

        Me.Refresh()

        ' Activated fires on every refocus, so this flag limits document loading to the first
        ' activation.
        bPrimaVolta = True
        Me.WindowState = FormWindowState.Maximized
        sGestFitofarm = GetMyIni("ARTICOLI", "FITOFARMACI")
        ' A blank value is written to the ini as NO, and "S" is widened to "SI" in the same way as
        ' the price flag.
        If sGestFitofarm = "" Then
            sGestFitofarm = "NO"
            WriMyIni("ARTICOLI", "FITOFARMACI", sGestFitofarm)
        End If
        sGestFitofarm = UCase(sGestFitofarm)
        If sGestFitofarm = "S" Then
            sGestFitofarm = "SI"
        End If

        Me.Text = "Importazione DDT (v. " & Application.ProductVersion & ")"
    End Sub

#Region "Trascodifica Unità di Misura"
    ''' <summary>
    ''' Fills two arrays in step: svUnmisPart holds a supplier unit code and svUnmisArr holds the
    ''' internal CODICE at the same index. Each comma-listed supplier code adds one pair, and each
    ''' row with an empty list adds an identity pair. Explicit codes are added first, so they win in
    ''' the lookup scan.
    ''' </summary>
    Private Sub fleggiTrascodificaUnitaMis()

        ReDim svUnmisPart(-1)
        ReDim svUnmisArr(-1)

        Dim vDati() As String
        Dim iPart As Integer
        Dim iOut As Integer
        Dim sCodice As String, sCodiciForn As String

        iOut = 0

        ' The SQL compares against an empty literal, and NULL rows fail that test, so the second
        ' query collects them.
        sSQL = "SELECT * FROM TAB_UNTMIS WHERE CODICI_FORN <> """ & """"
        CreaRsAdo(sSQL, 1, False)
        iAdo = 0
        Do While iAdo < dtAdo.Rows.Count
            'TUTTI I DIVERSI DA BLANK
            sCodiciForn = DBT2T(dtAdo, iAdo, "CODICI_FORN")
            sCodice = DBT2T(dtAdo, iAdo, "CODICE")
            If sCodiciForn <> "" Then
                ReDim vDati(-1)
                ' Codes are not trimmed, so "KG, PZ" stores " PZ" with its leading space.
                vDati = Split(sCodiciForn, ",")
                For iPart = 0 To UBound(vDati)
                    ReDim Preserve svUnmisPart(iOut)
                    ReDim Preserve svUnmisArr(iOut)
                    svUnmisPart(iOut) = vDati(iPart)
                    svUnmisArr(iOut) = sCodice
                    iOut = iOut + 1
                Next iPart
            End If
            iAdo = iAdo + 1
        Loop
        dtAdo.Dispose()
        'Adesso quelli bianchi
        sSQL = "SELECT * FROM TAB_UNTMIS WHERE CODICI_FORN IS NULL OR CODICI_FORN = """ & """"
        CreaRsAdo(sSQL, 1, False)
        iAdo = 0
        Do While iAdo < dtAdo.Rows.Count
            sCodiciForn = ""
            sCodice = DBT2T(dtAdo, iAdo, "CODICE")
            ReDim Preserve svUnmisPart(iOut)
            ReDim Preserve svUnmisArr(iOut)
            svUnmisPart(iOut) = sCodice
            svUnmisArr(iOut) = sCodice
            iOut = iOut + 1
            iAdo = iAdo + 1
        Loop
    End Sub

    ''' <summary>
    ''' At each index the input is checked first against the internal code, which returns it
    ''' unchanged, and then against the supplier code or a "*" wildcard. A wildcard target returns
    ''' the input itself. Example: with pairs ("CF","PZ"), "CF" skips the first test and returns
    ''' "PZ". Empty input or no match returns "NR".
    ''' </summary>
    Private Function fTrascodificaUnitaMis(ByVal spUnMisPart As String) As String
        Dim iPart As Integer

        If spUnMisPart = "" Then
            fTrascodificaUnitaMis = "NR"
        Else
            ' If both queries returned no rows, UBound is -1 and the result is "NR".
            For iPart = 0 To UBound(svUnmisPart)
                If spUnMisPart = svUnmisArr(iPart) Then
                    fTrascodificaUnitaMis = spUnMisPart
                    Exit Function
                End If
                If spUnMisPart = svUnmisPart(iPart) Or svUnmisPart(iPart) = "*" Then
                    If svUnmisArr(iPart) = "*" Then
                        fTrascodificaUnitaMis = spUnMisPart
                        Exit Function
                    End If

                    fTrascodificaUnitaMis = svUnmisArr(iPart)
                    Exit Function
                End If
            Next iPart
            fTrascodificaUnitaMis = "NR"
        End If
    End Function
#End Region

    Private Sub frmImpDDT_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If bPrimaVolta Then
            bPrimaVolta = False
            CaricaDDT(sCodForn, sPivaForn, sNomeFile)
            ' The registration date defaults to the document date shown after loading.
            txtDataReg.Text = txtDataDoc.Text
        End If
    End Sub

#Region "Fornitura"
    Public Sub leggiParametriFtp()
        LeggiParametriFtpIni(sServerFTP, sUteFTP, sPwdFTP, sPwdCryptFTP, sUsePassive, sPathB2B)
    End Sub
#End Region

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ' la scelta resta nel parametro che Load legge
    Private Sub k_aggiornaPrList_CheckedChanged(sender As Object, e As System.EventArgs) Handles k_aggiornaPrList.CheckedChanged
        ' Setting Checked in Load also fires this handler when the value changes, and the stored
        ' value is rewritten as "SI" or "NO".
        ScriviParametro("DDT_ACQUISTO", "AGGIORNA_PREZZO_LISTINO", If(k_aggiornaPrList.Checked, "SI", "NO"), "")
    End Sub

    ' Usa codice esistente: doppio clic su marca o articolo ART per scegliere l'articolo (FrmListTab)
    Private Sub dgDDT_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgDDT.CellDoubleClick
        ' Header cells report index -1.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        Dim sColonna As String = dgDDT.Columns(e.ColumnIndex).Name
        If (sColonna <> "MarcaART" And sColonna <> "ArticoloART") OrElse dgDDT.Rows(e.RowIndex).Cells("Azione").Value <> sC_codEsist Then Exit Sub
        ' The query goes to FrmListTab through sGblCommarea. On return, the same variable is
        ' expected to hold "MARCA|DESCRIZIONE|ARTICOLO|DESC_ART", and an empty value is treated as
        ' no choice.
        sGblCommarea = "SELECT A.MARCA, B.DESCRIZIONE, A.ARTICOLO, A.DESC_ART FROM ARTICOLI AS A LEFT JOIN TAB_MARCHE AS B ON A.MARCA = B.CODICE " &
                       " WHERE A.NON_USARE = 0 ORDER BY A.MARCA, A.ARTICOLO"
        Dim frm As New FrmListTab
        frm.ShowDialog()
        If sGblCommarea = "" Then Exit Sub
        Dim vScelta() As String = sGblCommarea.Split("|"c)
        ' Clearing it keeps the picked row from reaching the next user of the shared variable.
        sGblCommarea = ""
        With dgDDT.Rows(e.RowIndex)
            .Cells("MarcaART").Value = vScelta(0)
            .Cells("DescMarcaART").Value = vScelta(1)
            .Cells("ArticoloART").Value = vScelta(2)
            .Cells("DescArtART").Value = vScelta(3)
        End With
    End Sub
End Class
