''' <summary>
''' Avvio del programma: spMain legge l'ini (primo argomento che contiene ".INI"), apre i database e
''' carica la società; poi si apre la maschera indicata dal primo argomento rimasto in
''' sGblArguments (una Form di CalteVia o di valvaNor, senza badare alle maiuscole; FrmImport se
''' manca), passandole l'argomento successivo in sGblCommarea. Es.: CalteVia.exe cont.ini frmSyncrTab AUTOMATICO
''' </summary>
Module Avvio
    Sub Main()
        Application.EnableVisualStyles()
        If Not spMain(Application.StartupPath, Application.StartupPath, "CalteVia") Then Exit Sub

        Dim sMaschera As String = "FrmImport"
        If sGblArguments.Length > 0 Then sMaschera = sGblArguments(0)
        If sGblArguments.Length > 1 Then sGblCommarea = sGblArguments(1)

        ' prima le maschere del programma, poi quelle della libreria
        For Each oTipo As Type In GetType(Avvio).Assembly.GetTypes().Concat(GetType(Globale).Assembly.GetTypes())
            If String.Equals(oTipo.Name, sMaschera, StringComparison.OrdinalIgnoreCase) AndAlso GetType(Form).IsAssignableFrom(oTipo) Then
                Application.Run(CType(Activator.CreateInstance(oTipo), Form))
                Exit Sub
            End If
        Next
        MsgBox("Maschera non trovata: " & sMaschera, MsgBoxStyle.Exclamation, "ATTENZIONE")
    End Sub
End Module
