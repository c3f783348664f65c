' Main reads keys with Console.ReadKey, which refuses redirected input, so these tests call the
' module's functions joined as Main joins them. They share Program.composedTable, so they stay in
' one class, which xunit runs one test at a time.
Public Class ProgramTests

    Private Const Password As String = "playfair example"
    Private Const Ciphertext As String = "BMODZBXDNABEKUDMUIXMMOUVIF"

    Private Shared Function Run(text As String, password As String, crypt As Boolean) As String
        Dim formatted As String = Program.formatText(text, False)
        Program.composedTable = Program.generatePlayFairTable(Program.formatKey(Program.formatText(password, True)))
        Return Program.encryptText(formatted, Program.composedTable, crypt)
    End Function

    <Fact>
    Public Sub EncryptsTheExample()
        Assert.Equal(Ciphertext, Run("Hide the gold in the tree stump", Password, True))
    End Sub

    <Fact>
    Public Sub DecryptsTheExample()
        Assert.Equal("HIDETHEGOLDINTHETREXESTUMP", Run(Ciphertext, Password, False))
    End Sub

    <Fact>
    Public Sub FormatsTheText()
        Assert.Equal("ZAZOLCGESLAIAZNBALLOONXYXY", Program.formatText("Zażółć gęślą jaźń, balloon!xx?", False))
        Assert.Equal("BALXLOONSX", Program.formatText("balloons", False))
        Assert.Equal("GOLD", Program.formatText("Gold." & vbTab & "24" & ChrW(0), False))
        Assert.Equal("HELLO", Program.formatText("hello", True))
    End Sub

    <Fact>
    Public Sub BuildsTheTableFromThePassword()
        Assert.Equal("PASWORD", Program.formatKey(Program.formatText("password", True)))
        Program.generatePlayFairTable("PLAYFIREXM")
        Assert.Equal("MONARCHYBDEFGIKLPQSTUVWXZ", String.Concat(Program.generatePlayFairTable("MONARCHY")))
    End Sub

    ' In the MONARCHY table AR share a row and LU a column, both shifts wrapping; HI share neither.
    <Fact>
    Public Sub AppliesThePairRulesBothWays()
        Program.composedTable = Program.generatePlayFairTable("MONARCHY")
        Assert.Equal("RMUMBF", Program.encryptText("ARLUHI", Program.composedTable, True))
        Assert.Equal("ARLUHI", Program.encryptText("RMUMBF", Program.composedTable, False))
    End Sub

End Class
