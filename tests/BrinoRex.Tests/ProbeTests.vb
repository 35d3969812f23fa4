Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        Dim o As New clsReadData
        g_oConn = Activator.CreateInstance(g_oConn.GetType(), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "message.ah"))
        g_sMessageType = "Y"
        o.FillMenuCombo()
        Assert.Equal(6237, BrinoRex.My.MyProject.Forms.frmAH.mnuOrder.Items.Count)
    End Sub
End Class
