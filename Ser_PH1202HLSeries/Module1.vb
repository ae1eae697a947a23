' Holds the program's shared error code and message, along with helpers around them. These cover
' INI file reading and writing through the Windows profile-string API, a single-instance entry
' point that runs formMain, a responsive wait, path resolution against the application folder, a
' small result file and the list of serial ports. Communication code records its failures in
' pErrorCode and pErrorCmmt. pEND_CSV names the result file that END_csv_ writes and readEND_csv_
' parses, so it must be set before either is called.
Imports System.Net.Sockets
Imports System.IO.Ports

Module Module1
    ''' <summary>
    ''' Passed to the profile API as the default value, so getting it back means the key was
    ''' missing. The INI helpers also return it as their failure marker.
    ''' </summary>
    Public Const CHR_ERROR = "_ERR_"

    Public pErrorCode As String
    Public pErrorCmmt As String
    Public pEND_CSV As String

    Public Declare Function GetPrivateProfileString Lib "Kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Public Declare Function WritePrivateProfileString Lib "Kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    Function GetMyIniParam(ByVal fname As String, ByVal mSection As String, ByVal mKey As String) As String
        Dim retval As Integer
        ' The API writes into this space-filled 256-character buffer and returns the number of
        ' characters copied. Left trims off the padding, and values longer than the buffer come
        ' back cut short.
        Dim retStr As String = New String(" ", 256)
        retval = 0
        ' Double quotes are stripped so that a quoted path still names the file.
        fname = fname.Replace("""", "")
        retval = GetPrivateProfileString(mSection, mKey, CHR_ERROR, retStr, retStr.Length, fname)
        Return Microsoft.VisualBasic.Left(retStr, retval)

    End Function
    Function SetMyIniParam(ByVal fname As String, ByVal mSection As String, ByVal mKey As String, ByVal mData As String) As String
        ' Returns an empty string on success, and CHR_ERROR when the key is empty or the API
        ' reports failure.
        If mKey <> "" Then
            fname = fname.Replace("""", "")
            If WritePrivateProfileString(mSection, mKey, mData, fname) = 0 Then
                Return CHR_ERROR
            Else
                Return ""
            End If
        Else
            Return CHR_ERROR
        End If
    End Function
    Function GetMyIniKeyNum(ByVal fname As String, ByVal mSection As String, ByVal mKeyHeader As String, Optional ByVal StartNum As Integer = 1) As String()
        Dim retval As Integer
        Dim retStr As String = New String(" ", 256)
        Dim s() As String
        ReDim s(0)
        Dim sKey As String
        sKey = ""
        Dim cKey As String
        Dim i As Integer
        Try
            fname = fname.Replace("""", "")
            ' This reads key mKeyHeader & StartNum, then the following numbers up to 1000,
            ' stopping at the first missing key. Index 0 holds key StartNum. If the first key is
            ' missing, the result is one element holding CHR_ERROR.
            For i = StartNum To 1000
                sKey = mKeyHeader & CStr(i)
                retval = GetPrivateProfileString(mSection, sKey, CHR_ERROR, retStr, retStr.Length, fname)
                cKey = Left(retStr, retval)
                If cKey = CHR_ERROR Then
                    If i = StartNum Then
                        s(0) = CHR_ERROR
                        Return s
                    Else
                        Exit For
                    End If
                End If
                ' The array grows by one slot per key found. With header Port and StartNum 1, if
                ' keys Port1 and Port2 are present and Port3 is missing, the result has two
                ' elements.
                ReDim Preserve s(i - StartNum)
                s(i - StartNum) = cKey
            Next i
        Catch ex As Exception
            s(0) = CHR_ERROR
            Return s
        End Try
        Return s
    End Function

    <STAThread()>
    Public Sub Main()

        ' A named mutex that only its first owner can take lets just one copy of the program run;
        ' WaitOne(0) tests it without blocking.
        Dim ProcCount As New System.Threading.Mutex(False, "Ser_PH1202HLSeries")

        If Not ProcCount.WaitOne(0, False) Then
            MsgBox("Ser_PH1202HLSeries.exe is already running!!", MsgBoxStyle.Critical, "Error Information")
        Else
            Application.Run(New formMain)
            ' The mutex is released only after the main form has closed and Application.Run
            ' returns.
            ProcCount.ReleaseMutex()
        End If

    End Sub

    ''' <summary>
    ''' Busy-waits for waitTime seconds while pumping window messages. Elapsed time comes from
    ''' DateTime.Now, and a zero or negative time still does one pass.
    ''' </summary>
    Public Sub waitloop(ByVal waitTime As Double)
        Dim current As DateTime
        Dim span As TimeSpan

        Try
            current = DateTime.Now
            Do
                Application.DoEvents()
                span = DateTime.Now.Subtract(current)
            Loop Until span.TotalSeconds >= waitTime

        Catch ex As Exception

        End Try
    End Sub

    Public Function ChangePath(ByVal data As String) As String
        ' Only paths starting with a dot are resolved; all others, absolute or not, are returned
        ' as given.
        If data.StartsWith(".") = False Then
            Return data
        End If


        Dim curDir As String = My.Computer.FileSystem.CurrentDirectory()

        Try
            Dim appDir As String = My.Application.Info.DirectoryPath
            ' The relative parent is resolved against the application folder by briefly making it
            ' the current directory, and Finally restores the previous one even on failure. For
            ' example, .\log\end.csv with the program in C:\App gives C:\App\log\end.csv.
            My.Computer.FileSystem.CurrentDirectory = appDir
            Dim pPath As String = My.Computer.FileSystem.GetParentPath(data)
            pPath = My.Computer.FileSystem.GetDirectoryInfo(pPath).FullName
            Dim fn As String = My.Computer.FileSystem.GetName(data)
            Return pPath & "\" & fn
        Catch ex As Exception
            Return data
        Finally
            My.Computer.FileSystem.CurrentDirectory = curDir
        End Try

    End Function

    ''' <summary>
    ''' END_csv_ writes nothing for nNONE and nIDLE.
    ''' </summary>
    Public Enum eEND_CSV As Integer
        nERR = -1
        nNONE
        nIDLE
        nOK
        nPASS

    End Enum

    Public Function END_csv_(Optional ByVal res As eEND_CSV = eEND_CSV.nOK, Optional ByVal code As String = "", Optional ByVal cmmt As String = "", Optional ByVal Clear_ As Boolean = False) As Boolean
        Try
            ' The parent folder of pEND_CSV is created first, so writing to a fresh path works.
            If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.GetParentPath(pEND_CSV)) = False Then
                My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.GetParentPath(pEND_CSV))
            End If

            ' Clearing deletes the file and returns True whatever res is.
            If Clear_ Then
                If My.Computer.FileSystem.FileExists(pEND_CSV) Then
                    My.Computer.FileSystem.DeleteFile(pEND_CSV)
                End If
                Return True
            End If
            Dim outp_ As String = ""
            ' ERR writes a quoted ERR line, then the code line and the comment line. OK writes a
            ' quoted OK line, an empty line and the comment. PASS writes just the quoted word. Any
            ' other value writes nothing and returns False.
            Select Case res
                Case eEND_CSV.nERR
                    outp_ = Chr(34) & "ERR" & Chr(34) & vbCrLf & code & vbCrLf & cmmt
                Case eEND_CSV.nOK
                    outp_ = Chr(34) & "OK" & Chr(34) & vbCrLf & vbCrLf & cmmt

                Case eEND_CSV.nPASS
                    outp_ = Chr(34) & "PASS" & Chr(34)
                Case Else
                    Return False
            End Select
            ' The file is overwritten in the system's default ANSI code page, which readEND_csv_
            ' also reads with.
            My.Computer.FileSystem.WriteAllText(pEND_CSV, outp_, False, System.Text.Encoding.Default)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function readEND_csv_(ByRef resOK_ As Boolean, ByRef cmmt_ As String, ByRef cmmt2_ As String) As Boolean
        Try
            If My.Computer.FileSystem.FileExists(pEND_CSV) = False Then
                Return False
            End If
            Dim outp_ As String = My.Computer.FileSystem.ReadAllText(pEND_CSV, System.Text.Encoding.Default)
            If outp_ = "" Or outp_ Is Nothing Then
                Return False
            End If
            ' Lines are split on carriage return only, and Trim removes the line feed left at the
            ' start of each later part.
            Dim p_() As String = outp_.Split(Chr(13))
            ' Any first line containing OK counts as success. Otherwise the second and third lines
            ' give the code and the comment.
            resOK_ = p_(0).ToUpper.Contains("OK")
            If resOK_ = False Then
                cmmt_ = p_(1).Trim
                If p_.Length > 2 Then
                    cmmt2_ = p_(2).Trim
                End If
            End If
            Return True


        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function getCOMMLIST() As String()
        Try
            Dim ret(0) As String
            ret(0) = ""
            Dim k As Integer = 0
            ' An empty port list leaves the single empty-string element, so callers always get at
            ' least one element, as they also do after an exception.
            For Each strData As String In My.Computer.Ports.SerialPortNames
                ReDim Preserve ret(k)
                ret(k) = strData
                k = k + 1
            Next
            Return ret
        Catch ex As Exception
            Dim ret(0) As String
            ret(0) = ""
            Return ret
        End Try

    End Function
End Module
