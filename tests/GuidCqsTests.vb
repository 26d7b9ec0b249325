Imports GenerarUnGUIDunico
Imports Xunit

Public Class GuidCqsTests

    <Fact>
    Public Sub CadaLecturaEsUnGuidNuevoYEmptyEsCero()
        Using unGuidCqs As GuidCqs = GuidCqs.CreateNew()
            ' Reading GuidToString twice on one instance must give two different values.
            Dim primero As String = unGuidCqs.GuidToString
            Dim segundo As String = unGuidCqs.GuidToString
            Assert.NotEqual(primero, segundo)
            ' Format "D" is 32 hex digits and four hyphens, so the length is 36.
            Assert.Equal(36, primero.Length)
            Assert.True(System.Guid.TryParseExact(primero, "D", Nothing))
        End Using

        ' The shared Guid property also returns a new value on each read.
        Assert.NotEqual(GuidCqs.Guid, GuidCqs.Guid)
        Assert.Equal(System.Guid.Empty, GuidCqs.Empty)
        Assert.Equal("00000000-0000-0000-0000-000000000000", GuidCqs.EmptyToString)
    End Sub

End Class
