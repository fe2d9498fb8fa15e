''' <summary>
''' The jobs of clsMain, as a game calls it. The tests share the process's TMPDIR and VB file
''' number 1, so they stay in one class, which xunit runs one test at a time; each test points
''' TMPDIR at a fresh folder of its own before the class is created.
''' </summary>
Public Class clsMainTests
    Private Shared ReadOnly BaseTemp As String = Path.GetTempPath()
    Private Shared ReadOnly Files As New Dictionary(Of String, Integer) From {
        {"tmpAbout.wav", 101}, {"tmpPBW.wav", 102}, {"tmpShell.wav", 103}, {"tmpTerm.wav", 104}, {"tmpSec.wav", 105}}
    Private ReadOnly Temp As String = Path.Combine(BaseTemp, Path.GetRandomFileName()) & "/"
    Private ReadOnly Sounds As clsMain

    Public Sub New()
        Directory.CreateDirectory(Temp)
        Environment.SetEnvironmentVariable("TMPDIR", Temp)
        Sounds = CType(CreateObject("clsMain_NET.clsMain"), clsMain)
    End Sub

    Private Sub AssertUnpacked(name As String)
        Dim resource As New MemoryStream()
        GetType(clsMain).Assembly.GetManifestResourceStream("WAVE." & Files(name)).CopyTo(resource)
        Assert.Equal(resource.ToArray(), File.ReadAllBytes(Temp & name))
    End Sub

    <Fact>
    Public Sub CreatingUnpacksEachResourceIntoItsFile()
        Assert.Equal(Files.Keys.OrderBy(Function(name) name), Directory.GetFiles(Temp).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name))
        For Each name In Files.Keys
            AssertUnpacked(name)
        Next
    End Sub

    <Fact>
    Public Sub EachSoundPlays()
        Assert.True(Sounds.doAbout())
        Assert.True(Sounds.doPBW())
        Assert.True(Sounds.doShell())
        Assert.True(Sounds.doTerm())
        Assert.True(Sounds.doSec())
    End Sub

    <Fact>
    Public Sub ReloadRewritesTheFile()
        File.Delete(Temp & "tmpTerm.wav")
        Assert.True(Sounds.doTerm(True))
        AssertUnpacked("tmpTerm.wav")
        File.WriteAllText(Temp & "tmpPBW.wav", "not a wave")
        Assert.True(Sounds.doPBW(True))
        AssertUnpacked("tmpPBW.wav")
    End Sub

    <Fact>
    Public Sub PurgeDeletesTheFileThenFallsThroughToPlay()
        Assert.False(Sounds.doSec(, True))
        Assert.False(File.Exists(Temp & "tmpSec.wav"))
        Assert.False(Sounds.doSec(, True))
    End Sub

    <Fact>
    Public Sub AFailedLoadRaisesInDoAboutAlone()
        Directory.Delete(Temp, True)
        Assert.ThrowsAny(Of Exception)(Function() Sounds.doAbout(True))
        Assert.False(Sounds.doShell(True))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Shared Sub CreateAndLetGo()
        Dim released As New clsMain()
    End Sub

    <Fact>
    Public Sub ReleasePurgesAllFiles()
        Environment.SetEnvironmentVariable("TMPDIR", Temp & "released/")
        Directory.CreateDirectory(Temp & "released/")
        ' On a thread of its own, which ends, so that no stale stack slot keeps the object alive.
        Dim creator As New Threading.Thread(AddressOf CreateAndLetGo)
        creator.Start()
        creator.Join()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Assert.Empty(Directory.GetFiles(Temp & "released/"))
    End Sub
End Class
