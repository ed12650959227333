''' <summary>
''' Loads area names keyed by integer codes from pcode.txt in the current directory when
''' constructed, and turns two numeric ids into a location string. GetPCodeString walks the list in
''' file order, appending each area whose code equals syID followed by four zeros, and returns at
''' the first entry matching the code built from both ids; with no such match it returns the
''' gathered text, possibly empty.
''' </summary>
Public Class PCodeManager
    Private pCodeList As List(Of PCode)
    Private pCodeFile As String

    Public Sub New()
        pCodeList = New List(Of PCode)
        Try
            With My.Computer.FileSystem
                pCodeFile = .CurrentDirectory & "\pcode.txt"
                If .FileExists(pCodeFile) Then
                    '打开文件
                    Dim strArr() As String = {","}

                    Using MyReader As Microsoft.VisualBasic.FileIO.TextFieldParser = .OpenTextFieldParser(pCodeFile, strArr)
                    '直接使用Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFieldParser也是一样的
                    MyReader.TrimWhiteSpace = True

                    While True
                        If Not MyReader.EndOfData Then
                            Dim pCodeArr() As String = MyReader.ReadFields()
                            ' Lines with fewer than two fields or a non-numeric second field are
                            ' skipped; a malformed line makes ReadFields throw, which ends loading
                            ' through the outer catch.
                            If pCodeArr.Length >= 2 Then
                                If IsNumeric(pCodeArr(1)) Then
                                    Add(pCodeArr(0), pCodeArr(1))
                                Else
                                End If
                            End If
                        Else
                            Exit While
                        End If
                    End While
                    End Using
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTerminalManager_New")
        End Try
    End Sub

    Public Sub Add(area As String, pcode As String)
        Try
            ' IsNumeric accepts text such as "1.5" that Convert.ToInt32 rejects; that throw is
            ' logged here and only that entry is dropped.
            pCodeList.Add(New PCode With {.gt = Convert.ToInt32(pcode), .Privince = area})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "PCodeManager_Add")
        End Try
    End Sub

    Public Function GetPCodeString(syID As UInt16, xyId As UInt16) As String
        Dim pLocation As String = String.Empty
        Try
            ' syID 11 gives "110000", compared numerically against each Integer gt.
            Dim codeStr As String = syID & Strings.StrDup(4, "0")
            Dim deviceCode As String = syID.ToString & StrDup(xyId, 4)
            ' Matches accumulate in file order, so a matching province line listed after the
            ' matching device line is left out.
            For Each item In pCodeList
                If (item.gt = codeStr) Then pLocation &= item.Privince
                If (item.gt = deviceCode) Then
                    Return pLocation & item.Privince
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPCodeString")
        End Try
        Return pLocation
    End Function
End Class

Public Class PCode
    Public Property Privince As String

    Public Property gt As Integer
End Class
