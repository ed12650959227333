' Builds a per-day, per-tid folder tree under the FTP root and returns the file's path relative to
' that root, or an empty string when the file already exists.
Imports System.IO
''' <summary>
'''指定多媒体文件的存储目录
''' </summary>
''' <remarks></remarks>
Public Class ClassMultiMediaDirManager
    

    Private _ftpRootDir As String = ""


    Public Sub New(ByVal ftpRootDir As String)
        _ftpRootDir = ftpRootDir
    End Sub
    ''' <summary>
    ''' 获取文件目录
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="fileName"></param>
    ''' <returns>""：只文件存在</returns>
    ''' <remarks></remarks>
    Public Function GetFileDir(ByVal tid As String, ByVal fileName As String) As String

        With My.Computer.FileSystem
            Dim dirFirstLevel As String
            ' Example: root "D:\ftp", tid "T1", file "a.jpg" gives "D:\ftp\yyyyMMdd\T1\a.jpg"
            ' (today's local date) and returns "\yyyyMMdd\T1\a.jpg".
            dirFirstLevel = _ftpRootDir & "\" & Now.ToString("yyyyMMdd")
            If .DirectoryExists(dirFirstLevel) = False Then
                .CreateDirectory(dirFirstLevel)
            End If
            Dim dirTidLevel As String = dirFirstLevel & "\" & tid
            If .DirectoryExists(dirTidLevel) = False Then
                .CreateDirectory(dirTidLevel)
            End If

            Dim dirFullFileName As String = dirTidLevel & "\" & fileName

            ' Both folders are created even when this returns "".
            If .FileExists(dirFullFileName) Then               '已经存在
                Return ""
            End If
            Return dirFullFileName.Replace(_ftpRootDir, "")
        End With
    End Function
End Class
