Imports System
Imports System.ComponentModel
Imports System.IO

Public Class clsUtil

#Region " Directory "

    ''' <summary>
    ''' Does nothing when the path does not exist.
    ''' </summary>
    Public Shared Sub DeleteDirectory(ByVal stDirPath As String)
        If Directory.Exists(stDirPath) = True Then
            DeleteDirectory(New DirectoryInfo(stDirPath))
        End If
    End Sub

    ''' <summary>
    ''' Read-only files would make Delete fail, so their flag is cleared first. Subfolders are
    ''' handled first, depth-first, before this folder's Delete(True).
    ''' </summary>
    Public Shared Sub DeleteDirectory(ByVal hDirectoryInfo As DirectoryInfo)
        For Each hFileInfo As FileInfo In hDirectoryInfo.GetFiles()
            If (hFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                hFileInfo.Attributes = FileAttributes.Normal
            End If
        Next hFileInfo

        For Each hChildDirectoryInfo As DirectoryInfo In hDirectoryInfo.GetDirectories()
            DeleteDirectory(hChildDirectoryInfo)
        Next hChildDirectoryInfo

        If (hDirectoryInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            ' Assigning Directory replaces every attribute, which clears ReadOnly.
            hDirectoryInfo.Attributes = FileAttributes.Directory
        End If

        hDirectoryInfo.Delete(True)
    End Sub

#End Region

#Region " Process "

    ''' <summary>
    '''  Start a process.
    ''' </summary>
    ''' <param name="exePara">
    '''  The target application to start with parameter.
    ''' </param>
    ''' <param name="style">
    '''  Startup mode of the process, ProcessWindowStyle enum value
    '''  Normal : 0 (active and be displayed at last size and position.)
    '''  Hidden : 1 (Hidden)
    '''  Minimized : 2 (active and displayed as a icon.)
    '''  Maximized : 3 (active and displayed the maximized.)
    ''' </param>
    ''' <param name="wait">
    '''  "True" can make a current process wait until another process
    '''  is completed. "False"(Default) run another process asynchronously.
    ''' </param>
    Public Shared Sub MyShell(ByVal exePara As String, ByVal style As ProcessWindowStyle, Optional ByVal wait As Boolean = False)

        ' Splits exePara at the first space where the part before it names an existing file, so
        ' unquoted paths containing spaces work. Example: "C:\My Tools\a.exe x" gives FileName
        ' "C:\My Tools\a.exe" and arguments "x".
        Dim newProcess As System.Diagnostics.Process
        Dim psInfo As New ProcessStartInfo()
        Dim ppos As Integer
        Dim exeonly As String = exePara
        Dim paraonly As String = ""
        Dim paraAdd As String
        Dim quoted As Boolean
        Dim i As Integer
        Dim str As String

        'Separate the file name and parameters.
        ppos = exePara.IndexOf(" ")
        Do While ppos >= 0
            exeonly = exePara.Substring(0, ppos).Trim()
            ' Surrounding quotes are removed before File.Exists is checked.
            exeonly = exeonly.Trim(New Char() {""""c}).Trim(New Char() {"'"c}).Trim(New Char() {""""c})
            paraonly = exePara.Substring(ppos + 1).TrimStart()
            If File.Exists(exeonly) Then
                Exit Do
            End If
            ' If no split names a file, the whole string becomes FileName with no arguments.
            exeonly = exePara
            paraonly = ""
            ppos = exePara.IndexOf(" ", ppos + 1)
        Loop

        paraAdd = ""
        If paraonly <> "" Then
            quoted = False
            ' Rebuilds the arguments: quoted spans are copied as they are, each unquoted word is
            ' wrapped in quotes, and runs of spaces shrink to one. Example: a "b c" becomes "a" "b c".
            For i = 0 To paraonly.Length - 1
                str = paraonly.Substring(i, 1)
                If str = """" Then '########################## 処理追加
                    paraAdd += str '########################## 処理追加
                    quoted = (quoted = False) '########################## 処理追加
                ElseIf quoted Then
                    paraAdd += str
                    If i = paraonly.Length - 1 Then
                        ' Closes a quote left open at the end of the text.
                        paraAdd += """"
                    End If
                ElseIf str <> " " Then
                    If i = 0 Or (i - 1 > 0 AndAlso (
                                       paraonly.Substring(i - 1, 1) = " " Or
                                       paraonly.Substring(i - 1, 1) = """")) Then
                        paraAdd += """"
                    End If
                    paraAdd += str
                    If (i + 1 <= paraonly.Length - 1 AndAlso
                        (paraonly.Substring(i + 1, 1) = " " Or
                         paraonly.Substring(i + 1, 1) = """")) _
                      Or i = paraonly.Length - 1 Then
                        paraAdd += """"
                    End If
                ElseIf paraAdd.Length > 0 AndAlso paraAdd.Substring(paraAdd.Length - 1, 1) <> " " Then
                    paraAdd += " "
                End If
            Next
        End If
        paraonly = paraAdd.Trim()

        psInfo.FileName = exeonly
        psInfo.Arguments = paraonly
        psInfo.WindowStyle = style
        newProcess = Process.Start(psInfo)
        If wait Then
            ' Blocks the calling thread until the started process exits.
            newProcess.WaitForExit()
        End If

        If Not newProcess Is Nothing Then newProcess.Dispose()
        newProcess = Nothing
        psInfo = Nothing


    End Sub

#End Region

End Class
