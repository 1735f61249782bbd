Public Class LinkTests
    <Fact>
    Public Sub ConnectShowsModelOfHAT560()
        UI.Run(Sub()
                   UI.Main()
                   Link.Start("HAT560")
                   Try
                       Link.Round()
                       Assert.Equal("HAT560", MonitorContrName)
                       Assert.Equal(400, RealTimeData(HAT560_Jiankong.一路电压UAB))
                   Finally
                       Link.Stop()
                   End Try
               End Sub)
    End Sub
End Class
