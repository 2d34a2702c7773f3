''' <summary>
''' Tests the settings reader and the name counter on the default Scan form instance, which is
''' created but not shown; private methods are called through ScanHost's Run helper, and each test
''' disposes the form at the end.
''' </summary>
Public Class RuleTests
    Inherits ScanHost

    ' getConfigParameter: out-of-range values in the file fall back to their defaults.
    <Fact>
    Public Sub OutOfRangeSettingsAreClamped()
        ' The settings file is written before getConfigParameter runs, and each of these four
        ' values lies outside its accepted range.
        File.WriteAllText(IniFile, "[SET]" & vbLf & "ImgQuality=300" & vbLf & "Alpa=999" & vbLf & "RotateDir=7" & vbLf & "PrintType=9" & vbLf & "ResolutionStr=0*0" & vbLf)
        scan = Global.Scan.My.MyProject.Forms.Scan
        Run("getConfigParameter")
        Assert.Equal(60, scan.Config.图像质量)
        Assert.Equal(128, scan.Config.alpa)
        Assert.Equal(0, scan.Config.RotateDir)
        Assert.Equal(3, scan.Config.PrintType)
        Assert.Equal("IMG", scan.Config.命名规则)
        scan.Dispose()
        File.Delete(IniFile)
    End Sub

    ' GetSuffix and UpdateSuffix keep the counter's width and grow it past 9999.
    <Fact>
    Public Sub SuffixIsPaddedToItsWidth()
        scan = Global.Scan.My.MyProject.Forms.Scan
        scan.Config.命名方式 = 1
        scan.Config.命名后缀 = "0009"
        scan.TextBox后缀.Text = "0009"
        scan.UpdateSuffix()
        Assert.Equal("0010", scan.TextBox后缀.Text)
        scan.Config.命名后缀 = "9999"
        scan.TextBox后缀.Text = "9999"
        ' 9999 + 1 needs five digits, so the counter widens to "10000" rather than wrapping to
        ' "0000".
        scan.UpdateSuffix()
        Assert.Equal("10000", scan.TextBox后缀.Text)
        scan.Dispose()
    End Sub
End Class
