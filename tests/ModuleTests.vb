' What the comments of CTES_Crypt and Access_Module state. Decrypt and CreateKey share the key,
' so they stand in one class, whose tests run one at a time; the key is set back to 1 after use.
Public Class ModuleTests

    <Fact>
    Public Sub UnMaskTurnsEachSymbolIntoItsCharacterAndDropsTheRest()
        Assert.Equal("0123456789.#", CTES_Crypt.UnMask("ήⱠ◊ⱷ┐§ꜗ└ⱴ┌ὺ□"))
        Assert.Equal("1#", CTES_Crypt.UnMask("xⱠ □"))
        Assert.True(CTES_Crypt.UnMask("") = Nothing)
    End Sub

    <Fact>
    Public Sub DecryptReadsEachTokenAsBinaryAndFlagsAnInvalidKey()
        Assert.Equal("A", CTES_Crypt.Decrypt("1000001.1#"))
        Assert.Equal("AB", CTES_Crypt.Decrypt("500000.6#1000010.2#"))
        Assert.False(CTES_Crypt.IsKeyInvalid())
        Assert.Null(CTES_Crypt.Decrypt("2#"))
        Assert.True(CTES_Crypt.IsKeyInvalid())
    End Sub

    <Fact>
    Public Sub CreateKeySetsTheKeyOfDecryptAndKeepsItOnFailure()
        Try
            ' "AB" gives 2000011, of which Decrypt takes a tenth from a single token.
            Assert.True(CTES_Crypt.CreateKey("AB"))
            Assert.Equal("A", CTES_Crypt.Decrypt("1200002.1#"))
            Assert.False(CTES_Crypt.CreateKey(""))
            Assert.False(CTES_Crypt.CreateKey(New String(ChrW(127), 10000)))
            Assert.Equal("A", CTES_Crypt.Decrypt("1200002.1#"))
        Finally
            CTES_Crypt.CreateKey(ChrW(1))
        End Try
    End Sub

    <Fact>
    Public Sub IsUserAdministratorOnlyForAnAuthenticatedAdministrator()
        Dim before As IPrincipal = Threading.Thread.CurrentPrincipal
        Try
            Threading.Thread.CurrentPrincipal = New GenericPrincipal(New GenericIdentity(""), {"Administrator"})
            Assert.False(Access_Module.IsUserAdministrator())
            Threading.Thread.CurrentPrincipal = New GenericPrincipal(New GenericIdentity("user"), {"Users"})
            Assert.False(Access_Module.IsUserAdministrator())
            Threading.Thread.CurrentPrincipal = New GenericPrincipal(New GenericIdentity("user"), {"Administrator"})
            Assert.True(Access_Module.IsUserAdministrator())
        Finally
            Threading.Thread.CurrentPrincipal = before
        End Try
    End Sub
End Class
