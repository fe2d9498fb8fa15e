' Does a game's part: creates the sound library by its ProgId, plays each sound once, and ends.
Module Program
    Sub Main()
        Dim sounds As Object = CreateObject("clsMain_NET.clsMain")
        Console.WriteLine("doAbout: " & sounds.doAbout())
        Console.WriteLine("doShell: " & sounds.doShell())
        Console.WriteLine("doPBW: " & sounds.doPBW())
        Console.WriteLine("doTerm: " & sounds.doTerm())
        Console.WriteLine("doSec: " & sounds.doSec())
    End Sub
End Module
