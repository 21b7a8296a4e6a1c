' Lists sold items per document in a grid, filtered by customer and date range. Load fills the
' customer combo with a parallel list of codes and builds three arrays, indexed by the iXxx
' constants, holding column captions, database names and type codes. Button1 runs a parameterised
' join query, InizializzaDT builds an empty DataTable from those arrays, and result rows are
' copied across by position before binding to GrVend. Load must run first, since it fills both the
' arrays and vCliCod.
Imports System.Data
Public Class FrmAnalisiVenduto
    Dim sSql As String
    Private vCols() As String
    Private vColsDB() As String
    Private vColsTp() As String
    Dim DT As DataTable
    Dim iTipoRiga, iCliente, iRagSoc, iAnnoDoc, iNumDoc, iDataDoc As Integer
    Dim iMarca, iArticolo, iDescArt As Integer
    Dim iMaxCols As Integer
    ''' <summary>
    ''' Customer codes in the same order as the cmbCliente items, so a combo index maps straight to
    ''' its code.
    ''' </summary>
    Private vCliCod As New List(Of Integer)

    Private Sub FrmAnalisiVenduto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' clienti nella combo, come in FrmVerificaConsegnato
        valvaNor.Globale.CreaRsAdo("SELECT CLIENTE , RAG_SOC1 FROM ANAG_CLI WHERE OBSOLETO = 0 ORDER BY RAG_SOC1 ", 2, False)
        For Each oRiga As DataRow In valvaNor.Globale.dtAdo.Rows
            vCliCod.Add(oRiga("CLIENTE"))
            cmbCliente.Items.Add(oRiga("RAG_SOC1"))
        Next
        Me.txtDataA.Value = Now()
        txtDataDa.Format = DateTimePickerFormat.Custom
        ' A blank custom format marks the Da date as unset, so the query skips the lower bound
        ' while the format stays Custom.
        Me.txtDataDa.CustomFormat = " "

        iTipoRiga = 0
        iCliente = 1
        iRagSoc = 2
        iAnnoDoc = 3
        iNumDoc = 4
        iDataDoc = 5
        iMarca = 6
        iArticolo = 7
        iDescArt = 8
        iMaxCols = 8

        ' The arrays get indices 0 to iMaxCols, which is nine slots; slot 0 (Tipo) never becomes a
        ' grid column.
        ReDim Preserve vCols(iMaxCols)
        ReDim Preserve vColsDB(iMaxCols)
        ReDim Preserve vColsTp(iMaxCols)

        vCols(iTipoRiga) = "Tipo"
        vColsDB(iTipoRiga) = ""
        vColsTp(iTipoRiga) = "HS"


        vCols(iCliente) = "CodCli"
        vColsDB(iCliente) = "CLIENTE"
        vColsTp(iCliente) = "HI"

        vCols(iRagSoc) = "Cliente"
        vColsDB(iRagSoc) = "CLIENTE"
        vColsTp(iRagSoc) = "VS"

        vCols(iAnnoDoc) = "Anno"
        vColsDB(iAnnoDoc) = "ANNO"
        vColsTp(iAnnoDoc) = "VS"

        vCols(iNumDoc) = "N.Doc"
        vColsDB(iNumDoc) = "NUM_DOC"
        vColsTp(iNumDoc) = "VS"

        vCols(iDataDoc) = "Dt.Doc"
        vColsDB(iDataDoc) = "DATA_DOC"
        vColsTp(iDataDoc) = "VD"

        vCols(iMarca) = "Marca"
        vColsDB(iMarca) = "MARCA"
        vColsTp(iMarca) = "VS"

        vCols(iArticolo) = "Articolo"
        vColsDB(iArticolo) = "ARTICOLO"
        vColsTp(iArticolo) = "VS"

        vCols(iDescArt) = "Descrizione"
        vColsDB(iDescArt) = "DESC_ART"
        vColsTp(iDescArt) = "VS"
    End Sub

    Private Sub txtDataDa_ValueChanged(sender As Object, e As EventArgs) Handles txtDataDa.ValueChanged
        ' Leaving the Custom format is what turns on the lower date bound in Button1_Click.
        txtDataDa.Format = DateTimePickerFormat.[Short]
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        sSql = "SELECT A.CLIENTE, C.RAG_SOC1, A.ANNO, A.NRO_DOC, A.DATA_DOC, B.MARCA, B.ARTICOLO, D.DESC_ART "
        sSql = sSql & " FROM (((FVENDT A INNER JOIN FVENDD B ON A.ANNO = B.ANNO AND A.NRO_INT = B.NRO_INT) "
        sSql = sSql & " INNER JOIN ANAG_CLI AS C ON C.CLIENTE = A.CLIENTE) "
        sSql = sSql & " INNER JOIN ARTICOLI AS D ON D.MARCA = B.MARCA AND D.ARTICOLO = B.ARTICOLO AND D.MAGAZZINO = B.MAGAZ) "
        ' cliente scelto e date Dal (se impostata) / Al, come parametri
        Dim vParametri As New List(Of Object)
        ' The always-true start lets each optional filter be appended with AND.
        sSql = sSql & " WHERE 1 = 1 "
        If cmbCliente.SelectedIndex >= 0 Then
            sSql = sSql & " AND A.CLIENTE = ? "
            vParametri.Add(vCliCod(cmbCliente.SelectedIndex))
        End If
        If txtDataDa.Format <> DateTimePickerFormat.Custom Then
            sSql = sSql & " AND A.DATA_DOC >= ? "
            vParametri.Add(txtDataDa.Value.Date)
        End If
        ' The upper bound is exclusive at midnight after the Al date, so that whole day is
        ' included; for example, Al = 10 March gives DATA_DOC < 11 March.
        sSql = sSql & " AND A.DATA_DOC < ? "
        vParametri.Add(txtDataA.Value.Date.AddDays(1))
        valvaNor.Globale.CreaRsAdo(sSql, 2, False, vParametri.ToArray())
        ' DT is rebuilt on every search, so the grid never keeps rows from a previous run.
        InizializzaDT()

        valvaNor.Globale.iAdo = 0
        While valvaNor.Globale.iAdo < valvaNor.Globale.dtAdo.Rows.Count
            ' gli 8 valori della query, nell'ordine delle colonne (CodCli ... Descrizione)
            DT.Rows.Add(valvaNor.Globale.dtAdo.Rows(valvaNor.Globale.iAdo).ItemArray)
            valvaNor.Globale.iAdo = valvaNor.Globale.iAdo + 1
        End While
        GrVend.DataSource = DT
    End Sub
    Sub InizializzaDT()
        DT = New DataTable
        ' Starting at 1 skips the Tipo slot, which leaves eight columns to match the eight SELECT
        ' fields by position.
        For xCol = 1 To iMaxCols
            If Mid(vColsTp(xCol), 2, 1) = "S" Then
                DT.Columns.Add(vCols(xCol), Type.GetType("System.String"))
            ElseIf Mid(vColsTp(xCol), 2, 1) = "I" Then
                DT.Columns.Add(vCols(xCol), Type.GetType("System.Int32"))
            ElseIf Mid(vColsTp(xCol), 2, 1) = "D" Then
                DT.Columns.Add(vCols(xCol), Type.GetType("System.DateTime"))
            Else
                DT.Columns.Add(vCols(xCol), Type.GetType("System.String"))
            End If
        Next
    End Sub

End Class
