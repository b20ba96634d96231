''' <summary>
''' Checks that the window logo loads from the resource library as a 16-pixel-wide bitmap.
''' </summary>
Public Class ImagesTests

    <Fact>
    Public Sub TheLogoOfTheWindowLoadsFromTheResourceLibrary()
        Dim lo_Logo As Drawing.Bitmap = Zalvono.Resources.Images.Application_OBERON_Logo

        Assert.NotNull(lo_Logo)
        Assert.Equal(16, lo_Logo.Width)
    End Sub

End Class
