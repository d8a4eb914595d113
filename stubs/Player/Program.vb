' Starts one stand-in player (see StandInPlayer.vb) from the command line:
'   mono StubPlayer.exe [--ip=127.0.0.1] [--folder=<dir>] [--serial=...] [--name=...] [--group=...]
Module Program
    Sub Main(args As String())
        Dim opt As New Dictionary(Of String, String) From {{"ip", "127.0.0.1"}, {"serial", "00A0B0C0D001"}, {"name", "Stand-in player"}, {"group", ""}}
        For Each a In args.Where(Function(x) x.StartsWith("--") AndAlso x.Contains("="))
            opt(a.Substring(2, a.IndexOf("="c) - 2)) = a.Substring(a.IndexOf("="c) + 1)
        Next
        If Not opt.ContainsKey("folder") Then opt("folder") = IO.Path.Combine(IO.Path.GetTempPath(), "standin-" & opt("ip"))
        Dim p As New StandInPlayer(opt("ip"), opt("folder"), opt("serial"), opt("name")) With {.Group = opt("group")}
        p.Start()
        Console.WriteLine("Stand-in player {0} ({1}) on {2}, files in {3}", p.Name, p.Serial, p.IP, p.Folder)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
