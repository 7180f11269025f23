''' <summary>
''' Checks that the extension comes only from the file name, so the dot in folder d.e does not
''' count.
''' </summary>
Public Class InclTests

    <Fact>
    Public Sub GetFileName_TakesTheExtensionFromTheFileNameOnly()
        Assert.Equal("txt", gfGetFileName("C:\d.e\f.txt", enGetFileName.Extension))
        Assert.Equal("", gfGetFileName("C:\d.e\f", enGetFileName.Extension))
        Assert.Equal("", gfGetFileName("f", enGetFileName.Extension))
    End Sub

End Class
