' Handles the check button by taking a year and a registration number, loading that sales header
' and its detail rows, and using up each row's quantity against the remaining QTA_VEND on matching
' BOLLED rows for the same customer, brand and article. The query helpers fill the shared tables
' dtAdo, dtAdo2 and dtAdo3, and iAdo2 and iAdo3 walk them. All updates run in one transaction on
' connection 2, committed at the end.
Imports System.Windows.Forms
Imports valvaNor

Public Class frmVerifNAzoo

    Private Sub cmdVerif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVerif.Click
        ' These exits happen before DbTrIni, so an empty field or an unparsable number leaves no
        ' transaction open.
        If txtAnno.Text = "" Or txtNum.Text = "" Then Exit Sub
        Dim lNum As Long
        If Not Long.TryParse(txtNum.Text, lNum) Then Exit Sub
        DbTrIni(2)
        sSQL = "SELECT * FROM FVENDT WHERE ANNO = " + T2DB(txtAnno.Text) + " AND NRO_REG = " + CStr(lNum)
        CreaRsAdo(sSQL, 2, False)
        If dtAdo.Rows.Count > 0 Then
            ' Only the first header row is used, and its NRO_INT links the header to its detail
            ' rows.
            Dim iclr As Int64 = dbN2N(dtAdo, 0, "CLIENTE")
            Dim iNRO_INT As Int64 = dbN2N(dtAdo, 0, "NRO_INT")
            Dim datareg As String = DB2DATE(dtAdo, 0, "DATA_REG")
            sSQL = "SELECT * FROM FVENDD WHERE ANNO =   " + T2DB(txtAnno.Text) + " AND NRO_INT = " + CStr(iNRO_INT)
            CreaRsAdo2(sSQL, 2)
            Dim mrc As String
            Dim art As String
            Dim QTAN As Decimal
            Dim QTA_VEND As Decimal
            Dim QTAVDUP As Decimal
            iAdo2 = 0
            While iAdo2 < dtAdo2.Rows.Count
                mrc = DBT2T(dtAdo2, iAdo2, "MARCA")
                art = DBT2T(dtAdo2, iAdo2, "ARTICOLO")
                QTAN = dbN2N(dtAdo2, iAdo2, "QTA")
                sSQL = "SELECT * FROM BOLLET AS A  INNER JOIN BOLLED AS B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG "
                ' Delivery rows dated after the sale are tried first, oldest first.
                sSQL += " WHERE A.DATA_REG > " + CStr(DtoN(datareg))
                sSQL += " AND   A.CLIENTE =  " + Str(iclr)
                sSQL += " AND   B.MARCA =  " + T2DB(mrc)
                sSQL += " AND   B.ARTICOLO =  " + T2DB(art)
                sSQL += " AND   B.QTA_VEND > 0  "
                sSQL += " ORDER BY A.DATA_REG  "
                CreaRsAdo3(sSQL, 2)
                ' If no later rows exist, rows dated on or before the sale are used instead,
                ' newest first.
                If dtAdo3.Rows.Count = 0 Then
                    dtAdo3.Dispose()
                    sSQL = "SELECT * FROM BOLLET AS A  INNER JOIN BOLLED AS B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG "
                    sSQL += " WHERE A.DATA_REG <= " + CStr(DtoN(datareg))
                    sSQL += " AND   A.CLIENTE =  " + Str(iclr)
                    sSQL += " AND   B.MARCA =  " + T2DB(mrc)
                    sSQL += " AND   B.ARTICOLO =  " + T2DB(art)
                    sSQL += " AND   B.QTA_VEND > 0  "
                    sSQL += " ORDER BY A.DATA_REG DESC  "
                    CreaRsAdo3(sSQL, 2)
                End If
                iAdo3 = 0
                ' Stops once the row quantity is used up, so any later delivery rows keep their
                ' QTA_VEND.
                While iAdo3 < dtAdo3.Rows.Count And QTAN > 0
                    QTA_VEND = dbN2N(dtAdo3, iAdo3, "QTA_VEND")
                    Dim QTABLET As Decimal = dbN2N(dtAdo3, iAdo3, "QTA")
                    Dim IDRIGA As Int64 = dbN2N(dtAdo3, iAdo3, "IDRIGA")
                    Dim NRO_REG As Int64 = dbN2N(dtAdo3, iAdo3, "A.NRO_REG")
                    Dim ANNO As String = DBT2T(dtAdo3, iAdo3, "A.ANNO")
                    ' Example: QTAN 5 and rows with QTA_VEND 3 then 4 give 0 with QTAN 2, then 2
                    ' with QTAN 0.
                    If QTA_VEND >= QTAN Then
                        QTAVDUP = QTA_VEND - QTAN
                        QTAN = 0
                    Else
                        QTAVDUP = 0
                        QTAN = QTAN - QTA_VEND
                    End If
                    sSQL = "UPDATE BOLLED SET QTA_VEND = " + N2DB(QTAVDUP, "2")
                    sSQL += " WHERE ANNO = " + T2DB(ANNO) + " AND NRO_REG = " + CStr(NRO_REG) + " AND IDRIGA = " + CStr(IDRIGA)
                    DbAgg(sSQL, 2)
                    iAdo3 += 1
                End While
                iAdo2 += 1
            End While
        End If
        ' Commit and message also run when no header matched.
        DbTrCommit(2)
        MsgBox("Finito")
    End Sub
End Class
