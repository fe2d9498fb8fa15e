' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not to
' be had under Mono: LoadResData alone, the one member that prjExtRes calls.
Namespace VB6
    Public Module Support
        ''' <summary>
        ''' Returns the calling assembly's resource restype number ID, embedded under the name
        ''' "restype.ID", as a string decoded through the ANSI code page, the one through which
        ''' FilePut writes a string, so that the file written holds exactly the resource's bytes.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Function LoadResData(ByVal ID As Integer, ByVal restype As String) As String
            Using stream As Stream = Assembly.GetCallingAssembly().GetManifestResourceStream(restype & "." & ID)
                Dim data(CInt(stream.Length) - 1) As Byte
                stream.Read(data, 0, data.Length)
                Return Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetString(data)
            End Using
        End Function
    End Module
End Namespace
