' Stand-in for the engineering-data server: the start readies the environment of the server's Windows
' process that the plug-ins' outside programs and folders rely on, on this machine.
Imports System.Runtime.InteropServices

''' <summary>
''' The working folder, the Windows folders the plug-ins name (such as C:\temp) and the PATH of the programs.
''' </summary>
Friend Module modEnvironment

    <DllImport("libc", SetLastError:=True)>
    Private Function symlink(ByVal pstrTarget As String, ByVal pstrLink As String) As Integer
    End Function

    <DllImport("libc", SetLastError:=True)>
    Private Function chmod(ByVal pstrPath As String, ByVal pintMode As UInteger) As Integer
    End Function

    ''' <summary>
    ''' Makes the folder (when given) the working folder; makes each Windows folder one folder under it
    ''' (see WindowsFolder); makes each case-blind folder one folder under its lowercased path too (see
    ''' CaseBlindFolder); adds each program folder to the PATH, from which Mono starts a program named
    ''' without its folder (Windows' shell takes it from the working folder given) when it may be run, as
    ''' every .exe may on Windows.
    ''' </summary>
    Friend Sub Ready(ByVal pstrWorkingFolder As String, ByVal pcolWindowsFolders As IEnumerable(Of String), ByVal pcolCaseBlindFolders As IEnumerable(Of String), ByVal pcolProgramFolders As IEnumerable(Of String))
        If Not String.IsNullOrEmpty(pstrWorkingFolder) Then Environment.CurrentDirectory = Directory.CreateDirectory(pstrWorkingFolder).FullName
        For Each lstrFolder As String In pcolWindowsFolders
            WindowsFolder(lstrFolder)
        Next
        For Each lstrFolder As String In pcolCaseBlindFolders
            CaseBlindFolder(lstrFolder)
        Next
        For Each lstrFolder As String In pcolProgramFolders
            If Path.DirectorySeparatorChar = "/"c AndAlso Directory.Exists(lstrFolder) Then
                For Each lstrProgram As String In Directory.GetFiles(lstrFolder, "*.exe")
                    chmod(lstrProgram, &O755UI)
                Next
            End If
            If Not Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator).Contains(lstrFolder) Then
                Environment.SetEnvironmentVariable("PATH", Environment.GetEnvironmentVariable("PATH") & Path.PathSeparator & lstrFolder)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A Windows folder such as C:\temp lies under the working folder, and Mono (MONO_IOMAP=all) spells it
    ''' two ways there: "C:\temp" as it is when a folder is made, "C:/temp" when a file is opened. The
    ''' folder is made in the second spelling and the first is made a link to it, so both are one folder.
    ''' </summary>
    Private Sub WindowsFolder(ByVal pstrFolder As String)
        If Path.DirectorySeparatorChar = "\"c Then Return
        Dim lstrMapped As String = Directory.CreateDirectory(pstrFolder.Replace("\"c, "/"c)).FullName
        ' Where the link is there already (or the folder as spelled, from a run before), it stays.
        symlink(lstrMapped, Path.Combine(Environment.CurrentDirectory, pstrFolder))
    End Sub

    ''' <summary>
    ''' Windows finds a folder whatever the case of its path, and the plug-ins rely on it (the view
    ''' folder's archives are named in the lowercased path of their folder): the folder is made, and
    ''' each part of its path that lowercase spells otherwise gets a link of the lowercase name beside
    ''' it, so that the lowercased path names the same folder.
    ''' </summary>
    Private Sub CaseBlindFolder(ByVal pstrFolder As String)
        If Path.DirectorySeparatorChar = "\"c Then Return
        Dim lstrFolder As String = Directory.CreateDirectory(pstrFolder).FullName
        Dim lstrPath As String = Path.GetPathRoot(lstrFolder)
        For Each lstrPart As String In lstrFolder.Substring(lstrPath.Length).Split({Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
            ' Where the link is there already (from a run before), it stays.
            If lstrPart <> lstrPart.ToLower() Then symlink(lstrPart, Path.Combine(lstrPath, lstrPart.ToLower()))
            lstrPath = Path.Combine(lstrPath, lstrPart)
        Next
    End Sub

End Module
