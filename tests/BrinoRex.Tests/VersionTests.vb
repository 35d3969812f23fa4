''' <summary>
''' The new-version check at start, against the version server's stand-in.
''' </summary>
Public Class VersionTests

    <Fact>
    Public Sub NoNewerVersionGoesOnQuietly()
        Assert.True(New clsGetXmlCheckVers().GetXMLCheckVers())
    End Sub

    <Fact>
    Public Sub AnUnreachableServerGoesOnQuietly()
        Dim oProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        Try
            Assert.False(New clsGetXmlCheckVers().GetXMLCheckVers())
        Finally
            Net.WebRequest.DefaultWebProxy = oProxy
        End Try
    End Sub
End Class
