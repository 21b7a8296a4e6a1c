Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Resources
Imports System.Globalization

' Ogni maschera di valvaNor e di CalteVia si costruisce, e le sue risorse hanno ogni chiave che il
' designer legge con resources.GetObject (una chiave mancante darebbe un'immagine vuota in silenzio).
<TestFixture>
Public Class TestMaschere
    ''' <summary>
    ''' Runs once before the fixture's tests; the AmbienteProva instance is created only for what
    ''' its constructor prepares, since the variable is never read afterwards.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Prepara()
        ' alcune maschere leggono il database già nel costruttore (frmListMarche)
        Dim oAmb As New AmbienteProva()
    End Sub

    <Test>
    Public Sub OgniMascheraSiCostruisceConTutteLeRisorse()
        ' Activator.CreateInstance below calls each form's parameterless constructor, so every
        ' type listed here must have one.
        Dim vMaschere As Type() = {GetType(valvaNor.frmListTab), GetType(valvaNor.frmListClienti), GetType(valvaNor.frmListMarche), GetType(valvaNor.fx31Mail),
                                   GetType(CalteVia.FrmImport), GetType(CalteVia.frmImpDDT), GetType(CalteVia.frmExpDDT), GetType(CalteVia.frmImpVendite), GetType(CalteVia.FrmListTab), GetType(CalteVia.frmImpComm), GetType(CalteVia.FrmVerificaConsegnato),
                                   GetType(CalteVia.frmSyncrTab), GetType(CalteVia.frmVerifNAzoo), GetType(CalteVia.FrmAnalisiVenduto),
                                   GetType(CalteVia.FrmConservazione), GetType(CalteVia.Form2)}
        ' Reads every .vb file under the two src folders once, so the loop can search the designer
        ' code of each form without reading the disk again.
        Dim vSorgenti = Directory.GetFiles(Path.Combine(AmbienteProva.CartellaRepo(), "001_valvaNor", "src"), "*.vb").
                        Concat(Directory.GetFiles(Path.Combine(AmbienteProva.CartellaRepo(), "002_CalteVia", "src"), "*.vb")).
                        Select(Function(f) File.ReadAllText(f)).ToList()
        For Each oTipo As Type In vMaschere
            ' Building the form runs its constructor; Using disposes it right away, because the
            ' resource check below needs only the type.
            Using f As Form = CType(Activator.CreateInstance(oTipo), Form)
                Assert.IsNotNull(f, oTipo.Name)
            End Using
            ' The match uses only the simple type name and is case-sensitive, so
            ' valvaNor.frmListTab and CalteVia.FrmListTab find different files; a form whose code
            ' never creates a ComponentResourceManager gives Nothing and is skipped.
            Dim sDesigner As String = vSorgenti.FirstOrDefault(Function(s) s.Contains("ComponentResourceManager(GetType(" & oTipo.Name & "))"))
            If sDesigner Is Nothing Then Continue For
            Dim vChiavi As New List(Of String)
            ' Collects the keys of the invariant-culture resource set embedded for the type,
            ' loading it if needed and falling back to parent cultures.
            For Each oVoce As DictionaryEntry In New ComponentResourceManager(oTipo).GetResourceSet(CultureInfo.InvariantCulture, True, True)
                vChiavi.Add(CStr(oVoce.Key))
            Next
            ' Only literal keys written as resources.GetObject("...") are matched by the pattern;
            ' keys built at run time are not checked.
            For Each m As Match In Regex.Matches(sDesigner, "resources\.GetObject\(""([^""]+)""\)")
                Assert.Contains(m.Groups(1).Value, vChiavi, oTipo.Name)
            Next
        Next
    End Sub
End Class
