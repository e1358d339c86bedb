Imports System.IO

Public Class ControlliTests

    <Fact>
    Public Sub RegExTextBox_ValidaIlTestoConIlPatternDelTipo()
        Using tb As New Landador.Controlli.RegExTextBox()
            tb.RegExType = Landador.RegularExpressions.RegExp.Patterns.UrlRegExp
            tb.Text = "127.0.0.1:8000"
            Assert.True(tb.IsValid)
            tb.Text = "host non valido!"
            Assert.False(tb.IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub InfoDS_LettoDaCommonResHaApplicazione19ConOpzioni()
        Dim ds As New Landador.Res.InfoDS
        Using sr As New StringReader(Landador.Res.CommonRes.Info)
            ds.ReadXml(sr)
        End Using
        ' FindByAppID returns no row when the resource text lacks id 19, so the NotNull check has
        ' to come before the options are read.
        Dim app As Landador.Res.InfoDS.ApplicationRow = ds.Application.FindByAppID(19)
        Assert.NotNull(app)
        Dim opzioni As Landador.Res.InfoDS.OptionsRow() = app.GetOptionsRows()
        Assert.True(opzioni.Length >= 2)
        Assert.False(opzioni(0).IsNameNull())
    End Sub

End Class
