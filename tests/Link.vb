''' <summary>
''' Sets up the serial link to the controller stand-in (stubs/link.sh) for tests that talk to a
''' controller, points the program's port at it, and reads the stand-in's output.
''' </summary>
Public Module Link
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly Port As String = If(Environment.GetEnvironmentVariable("HAT500_PORT"), "/dev/ttyUSB0")
    Public ReadOnly LogFile As String = If(Environment.GetEnvironmentVariable("HAT500_LOG"), "/tmp/hat500-controller.log")

    Private Function FindRoot() As String
        Dim d = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(d, "stubs", "link.sh"))
            d = IO.Path.GetDirectoryName(d.TrimEnd("/"c))
        Loop
        Return d
    End Function

    ''' <summary>Starts the stand-in as the given model and opens the program's port on it.</summary>
    Public Sub Start(ByVal model As String, Optional ByVal address As Integer = 1)
        If COM.IsOpen Then COM.Close()
        Script("start " & model & " " & address)
        InitValue(2) = Port
        ModAddr = CByte(address)
        Com_Err = False
        Assert.True(OpenCom())
    End Sub

    Public Sub [Stop]()
        If COM.IsOpen Then COM.Close()
        Script("stop")
    End Sub

    ''' <summary>Runs the program's link steps as TmrMain does, one full round from step 1.</summary>
    Public Sub Round()
        WorkNum = 0
        For i = 1 To 11
            HAT560_Main()
        Next
    End Sub

    ''' <summary>The stand-in's lines since it started.</summary>
    Public Function Log() As String()
        Return IO.File.ReadAllLines(LogFile)
    End Function

    Private Sub Script(ByVal args As String)
        Dim p = Process.Start(New ProcessStartInfo("bash", IO.Path.Combine(Root, "stubs", "link.sh") & " " & args) With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
    End Sub
End Module
