Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' On construction writes five hidden wave files to the temp folder. Each do* method deletes its
''' file when fPurge is set, rewrites it when LoadFile is set, and otherwise plays it without
''' waiting.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsMain_NET.clsMain")> Public Class clsMain
    Private Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer

    Private Const SND_SYNC As Short = &H0s 'play synchronously (default)
    Private Const SND_ASYNC As Short = &H1s 'play asynchronously
    Private Const SND_MEMORY As Short = &H4s 'lpszSoundName points to a memory file
    Private Const SND_LOOP As Short = &H8s 'loop the sound until next sndPlaySound
    Private Const SND_NOSTOP As Short = &H10s ' don't stop any currently playing sound
    Private Const SND_FILENAME As Integer = &H20000 ' name is file name


    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Private Const MAX_PATH As Short = 260
    ''' <summary>
    ''' Shared by all five loaders, so after construction it holds only the last clip loaded.
    ''' </summary>
    Private waveData As String
    Private initPath As String
    Private vbUnicode As Long
    Public Function doAbout(Optional ByRef LoadFile As Boolean = False, Optional ByRef fPurge As Boolean = False) As Boolean
        On Error GoTo errHandler
        ' The files are hidden, so Dir$ needs vbHidden to find them. If fPurge is set but the file
        ' is missing, execution falls through to the load or play branch below.
        If fPurge = True And Dir$(initPath & "tmpAbout.wav", vbHidden) <> "" Then
            SetAttr(initPath & "tmpAbout.wav", vbNormal)
            Kill(initPath & "tmpAbout.wav")
            ' A purge always returns False.
            Exit Function
        End If
        'load file....the sound's data is copied to waveData
        If LoadFile = True Then
            waveData = StrConv(LoadResData(101, "WAVE"), vbUnicode)
            'create the file (overwrite) in the temp path
            'see if the file already exists
            If Dir$(initPath & "tmpAbout.wav", vbHidden) <> "" Then
                ' The hidden attribute from an earlier load is reset before the file is deleted.
                SetAttr(initPath & "tmpAbout.wav", vbNormal)
                Kill(initPath & "tmpAbout.wav")
            End If
            ' File number 1 is opened and closed within this step, so the five loaders can reuse
            ' it one after another.
            FileOpen(1, initPath & "tmpAbout.wav", OpenMode.Binary, OpenAccess.Write) 'create the file
            FilePut(1, waveData)
            FileClose(1)
            ' Hidden only after FileClose, so the file is complete before it is hidden.
            SetAttr(initPath & "tmpAbout.wav", vbHidden)
            doAbout = True
            Exit Function
        Else
            ' The flags combine to &H20001. A nonzero result from sndPlaySound converts to True.
            Return sndPlaySound(initPath & "tmpAbout.wav", SND_ASYNC Or SND_FILENAME) ' play the sound asynchronously so that an application continues along
        End If
errHandler:
        doAbout = False
        ' doAbout alone re-raises the caught error. The other four return False silently.
        On Error Resume Next 'to suppress the error due to cache
        Err.Raise(Err.Number, , Err.Description)
    End Function
    Public Function doShell(Optional ByRef LoadFile As Boolean = False, Optional ByRef fPurge As Boolean = False) As Boolean
        On Error GoTo errHandler
        If fPurge = True And Dir$(initPath & "tmpShell.wav", vbHidden) <> "" Then
            SetAttr(initPath & "tmpShell.wav", vbNormal)
            Kill(initPath & "tmpShell.wav")
            Exit Function
        End If
        'load file....the sound's data is copied to waveData
        If LoadFile = True Then
            waveData = StrConv(LoadResData(103, "WAVE"), vbUnicode)
            'create the file (overwrite) in the temp path
            'see if the file already exists
            If Dir$(initPath & "tmpShell.wav", vbHidden) <> "" Then
                SetAttr(initPath & "tmpShell.wav", vbNormal)
                Kill(initPath & "tmpShell.wav")
            End If
            FileOpen(1, initPath & "tmpShell.wav", OpenMode.Binary, OpenAccess.Write) 'create the file
            FilePut(1, waveData)
            FileClose(1)
            SetAttr(initPath & "tmpShell.wav", vbHidden)
            Return True
        Else
            Return sndPlaySound(initPath & "tmpShell.wav", SND_ASYNC Or SND_FILENAME) ' play the sound asynchronously so that an application continues along
        End If
' Errors end here with the default result False and are not re-raised.
errHandler:
    End Function
    Public Function doPBW(Optional ByRef LoadFile As Boolean = False, Optional ByRef fPurge As Boolean = False) As Boolean
        On Error GoTo errHandler
        If fPurge = True And Dir$(initPath & "tmpPBW.wav", vbHidden) <> "" Then
            SetAttr(initPath & "tmpPBW.wav", vbNormal)
            Kill(initPath & "tmpPBW.wav")
            Exit Function
        End If
        'load file....the sound's data is copied to waveData
        If LoadFile = True Then
            ' Resource 102 belongs to PBW and 103 to Shell, so the IDs do not follow the method
            ' order.
            waveData = StrConv(LoadResData(102, "WAVE"), vbUnicode)
            'create the file (overwrite) in the temp path
            'see if the file already exists
            If Dir$(initPath & "tmpPBW.wav", vbHidden) <> "" Then
                SetAttr(initPath & "tmpPBW.wav", vbNormal)
                Kill(initPath & "tmpPBW.wav")
            End If
            FileOpen(1, initPath & "tmpPBW.wav", OpenMode.Binary, OpenAccess.Write) 'create the file
            FilePut(1, waveData)
            FileClose(1)
            SetAttr(initPath & "tmpPBW.wav", vbHidden)
            Return True
        Else
            Return sndPlaySound(initPath & "tmpPBW.wav", SND_ASYNC Or SND_FILENAME) ' play the sound asynchronously so that an application continues along
        End If
errHandler:
    End Function
    Public Function doTerm(Optional ByRef LoadFile As Boolean = False, Optional ByRef fPurge As Boolean = False) As Boolean
        On Error GoTo errHandler
        If fPurge = True And Dir$(initPath & "tmpTerm.wav", vbHidden) <> "" Then
            SetAttr(initPath & "tmpTerm.wav", vbNormal)
            Kill(initPath & "tmpTerm.wav")
            Exit Function
        End If
        'load file....the sound's data is copied to waveData
        If LoadFile = True Then
            waveData = StrConv(LoadResData(104, "WAVE"), vbUnicode)
            'create the file (overwrite) in the temp path
            'see if the file already exists
            If Dir$(initPath & "tmpTerm.wav", vbHidden) <> "" Then
                SetAttr(initPath & "tmpTerm.wav", vbNormal)
                Kill(initPath & "tmpTerm.wav")
            End If
            FileOpen(1, initPath & "tmpTerm.wav", OpenMode.Binary, OpenAccess.Write) 'create the file
            FilePut(1, waveData)
            FileClose(1)
            SetAttr(initPath & "tmpTerm.wav", vbHidden)
            Return True
        Else
            Return sndPlaySound(initPath & "tmpTerm.wav", SND_ASYNC Or SND_FILENAME) ' play the sound asynchronously so that an application continues along
        End If
errHandler:
    End Function
    Public Function doSec(Optional ByRef LoadFile As Boolean = False, Optional ByRef fPurge As Boolean = False) As Boolean
        On Error GoTo errHandler
        If fPurge = True And Dir$(initPath & "tmpSec.wav", vbHidden) <> "" Then
            SetAttr(initPath & "tmpSec.wav", vbNormal)
            Kill(initPath & "tmpSec.wav")
            Exit Function
        End If
        'load file....the sound's data is copied to waveData
        If LoadFile = True Then
            waveData = StrConv(LoadResData(105, "WAVE"), vbUnicode)
            'create the file (overwrite) in the temp path
            'see if the file already exists
            If Dir$(initPath & "tmpSec.wav", vbHidden) <> "" Then
                SetAttr(initPath & "tmpSec.wav", vbNormal)
                Kill(initPath & "tmpSec.wav")
            End If
            FileOpen(1, initPath & "tmpSec.wav", OpenMode.Binary, OpenAccess.Write) 'create the file
            FilePut(1, waveData)
            FileClose(1)
            SetAttr(initPath & "tmpSec.wav", vbHidden)
            Return True
        Else
            Return sndPlaySound(initPath & "tmpSec.wav", SND_ASYNC Or SND_FILENAME) ' play the sound asynchronously so that an application continues along
        End If
errHandler:
    End Function
    Private Sub Class_Initialize()
        ' GetTempPath fills a MAX_PATH buffer of nulls and returns the length written. For
        ' example, "C:\Temp\" returns 8, and Left trims the buffer to that.
        initPath = New String(vbNullChar, MAX_PATH)
        Dim pathLength As Integer = GetTempPath(MAX_PATH, initPath)
        ' The temp path ends in a backslash, so file names are appended directly.
        initPath = Left(initPath, pathLength)
        ' All five files must exist before any play call finds them.
        doAbout(True, False)
        doShell(True, False)
        doPBW(True, False)
        doTerm(True, False)
        doSec(True, False)
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate()
        MyBase.Finalize()
    End Sub

    Private Sub Class_Terminate()
        'unload file
        On Error Resume Next
        sndPlaySound("", SND_ASYNC Or SND_FILENAME) 'stop playing
        ' Each purge deletes only a file that Dir$ finds. Resume Next keeps one failure from
        ' skipping the rest.
        doAbout(False, True)
        doShell(False, True)
        doPBW(False, True)
        doTerm(False, True)
        doSec(False, True)
    End Sub

End Class
