''' <summary>
''' Checks that text encoded to Base32 holds no letter O and decodes back unchanged.
''' </summary>
Public Class Base32Tests

    <Fact>
    Public Sub TextRoundTripsThroughBase32()
        Dim code = Landador.Base32.StrToBase32("Landador-1234")
        Assert.DoesNotContain("O", code)
        Assert.Equal("Landador-1234", Landador.Base32.Base32ToStr(code))
    End Sub

End Class
