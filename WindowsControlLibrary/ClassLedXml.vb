Imports System.Xml
Imports System.Text
Imports System.IO

''' <summary>
''' Builds the XML command messages this side sends and parses the ones it receives. Each outgoing
''' message is a Command element with name, sn and version attributes. The Create methods collect
''' key/value pairs in a list of DictionaryEntry and pass them to CreateXmlStr or
''' CreateXmlStrForSubList. CreateXmlStr returns UTF-8 bytes; CreateXmlStrForSubList returns a
''' string with a Count element and a TerminalList wrapper. Both assemble nodes through CreateNode,
''' AppendElement and AppendAttr and draw the sn from the counter this instance shares across all
''' builders. The parsing methods read the command name or element values and undo the Base64 and
''' hex encodings the builders apply; most methods log failures and return an empty result instead
''' of throwing.
''' </summary>
Public Class ClassLedXml
    ''' <summary>
    ''' Written into the version attribute of every Command element by CreateNode.
    ''' </summary>
    Public Const version As String = "1.0.0"
    Private myLog As Logging.Log = New Logging.Log
    ''' <summary>
    ''' Message sequence counter, shared by every Create method of this instance and advanced only
    ''' through GetSN.
    ''' </summary>
    Private sn As Integer = 0
    ''' <summary>
    ''' Zero-length array returned by byte builders on failure, so callers get an empty buffer
    ''' rather than Nothing.
    ''' </summary>
    Private emptyData(-1) As Byte
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Pre-increments, so the first call returns 1; after 65536 the next call exceeds 256*256 and
    ''' resets to 0, giving the sequence 65535, 65536, 0, 1.
    ''' </summary>
    Public Function GetSN() As Integer
        sn += 1
        If sn > (256 * 256) Then
            sn = 0
        End If
        Return sn
    End Function

    ''' <summary>
    ''' Has no handler of its own, so an exception before CreateXmlStr (for example from encoding
    ''' the password) reaches the caller.
    ''' </summary>
    Public Function CreateLoginReqStr(ByVal name As String, ByVal pass As String) As Byte()
        Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
        Dim de As DictionaryEntry
        de = New DictionaryEntry
        de.Key = "UserID"
        de.Value = name
        nvList.Add(de)
        ' DictionaryEntry is a structure, so Add stored a copy and reusing de for the second pair
        ' does not alter the first entry.
        de.Key = "UserPWD"
        ' The password travels as Base64 of its UTF-8 bytes; GetLoginInfo reverses this with
        ' FromBase64String and UTF8.GetString.
        pass = Convert.ToBase64String(Encoding.UTF8.GetBytes(pass))
        de.Value = pass
        nvList.Add(de)
        Return CreateXmlStr(EnumLedCommand.LOGIN_REQ, GetSN(), nvList)
    End Function

    Public Function CreateLink() As Byte()
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            de = New DictionaryEntry
            de.Key = "Time"
            ' Uses local time in a fixed 24-hour layout, such as "2000-01-02 13:04:05" for 1:04:05
            ' PM.
            de.Value = Now.ToString("yyyy-MM-dd HH:mm:ss")
            nvList.Add(de)
            Return CreateXmlStr(EnumLedCommand.LINK, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateLink")
        End Try
        Return emptyData
    End Function

    Public Function CreateCHANGEOFSTATE_INFO(ByVal tid As String, ByVal isOnline As Boolean) As Byte()
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            de = New DictionaryEntry
            de.Key = "TerminalID"
            de.Value = tid
            nvList.Add(de)
            de.Key = "Value"
            ' Online is sent as 1 and offline as 0.
            If isOnline Then
                de.Value = 1
            Else
                de.Value = 0
            End If
            nvList.Add(de)

            Return CreateXmlStr(EnumLedCommand.CHANGEOFSTATE_INFO, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateCHANGEOFSTATE_INFO")
        End Try
        Return emptyData
    End Function

    Public Function CreateCHANGEOFSTATE_INFOEx(ByVal vi As ClassVehicleInfo, ByVal isOnline As Boolean) As Byte()
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            de = New DictionaryEntry
            de.Key = "TerminalID"
            ' Packs vehicle number, terminal id and group name into one comma-separated TerminalID
            ' value, matching the format CreateGETONLINELISTRESPEx uses for known vehicles.
            de.Value = vi.VehicleNO & "," & vi.TId & "," & vi.groupName
            nvList.Add(de)
            de.Key = "Value"
            If isOnline Then
                de.Value = 1
            Else
                de.Value = 0
            End If
            nvList.Add(de)

            Return CreateXmlStr(EnumLedCommand.CHANGEOFSTATE_INFO, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateCHANGEOFSTATE_INFOEx")
        End Try
        Return emptyData
    End Function

    Public Sub GetLedDownLoadDataFromLedServer(ByVal buf() As Byte, ByRef tid As String, ByRef data As Byte())
        Try
            Using ms As MemoryStream = New MemoryStream(buf)
                Using reader As XmlReader = XmlReader.Create(ms)
                    While reader.Read()
                        ' ReadElementString consumes the whole TerminalID element, so the reader
                        ' is then expected to sit on the Data element; anything else between them
                        ' raises an exception, which is logged.
                        If reader.Name = "TerminalID" Then
                            tid = reader.ReadElementString("TerminalID")
                            Dim dataText As String = reader.ReadElementString("Data")
                            ' VB's / yields a Double that is rounded into the Integer, so a
                            ' 4-character string gives 2 bytes.
                            Dim byteLen As Integer = dataText.Length / 2
                            Dim i As Integer = 0
                            Dim buffer(byteLen - 1) As Byte
                            While i < byteLen
                                ' Mid is 1-based, so byte i comes from characters 2i+1 and 2i+2
                                ' parsed as base 16; "0A1F" yields 0x0A and 0x1F.
                                buffer(i) = Convert.ToByte(Mid(dataText, 2 * i + 1, 2), 16)
                                i += 1
                            End While
                            ' tid and data are ByRef outputs and are left unchanged if no
                            ' TerminalID element appears or an exception occurs first.
                            data = buffer
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "GetLedDownLoadDataFromLedServer")
        End Try
    End Sub

    Public Function CreateLedDownLoadDataToLedServer(ByVal tid As String, ByVal data() As Byte) As Byte()
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            de = New DictionaryEntry
            de.Key = "TerminalID"
            de.Value = tid
            nvList.Add(de)
            de.Key = "Data"
            ' BitConverter gives uppercase pairs with dashes, such as "0A-1F"; removing them
            ' yields "0A1F", the form GetLedDownLoadDataFromLedServer decodes.
            Dim dataText As String = BitConverter.ToString(data)
            dataText = dataText.Replace("-", "")
            de.Value = dataText
            nvList.Add(de)

            Return CreateXmlStr(EnumLedCommand.UPLOADDATA, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateLedDownLoadDataToLedServer")
        End Try
        Return emptyData
    End Function

    Public Function CreateLedDownLoadDataToLedServer(ByVal tid As String, ByVal data As String) As Byte()
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            de = New DictionaryEntry
            de.Key = "TerminalID"
            de.Value = tid
            nvList.Add(de)
            de.Key = "Data"
            ' Text is first converted to gb2312 bytes and then hex-encoded just like the byte
            ' overload.
            Dim b() As Byte = Encoding.GetEncoding("gb2312").GetBytes(data)
            Dim dataText As String = BitConverter.ToString(b)
            dataText = dataText.Replace("-", "")
            de.Value = dataText
            nvList.Add(de)

            Return CreateXmlStr(EnumLedCommand.UPLOADDATA, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateLedDownLoadDataToLedServer")
        End Try
        Return emptyData
    End Function

    ''' <summary>
    ''' Returns a string rather than bytes, since it goes through CreateXmlStrForSubList; an empty
    ''' list still produces Count 0 and an empty TerminalList.
    ''' </summary>
    Public Function CreateGETONLINELISTRESP(ByVal tl As List(Of ClassTerminalLoginInfo)) As String
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            For Each t As ClassTerminalLoginInfo In tl
                de = New DictionaryEntry
                de.Key = "id"
                de.Value = t.terminalID
                nvList.Add(de)
            Next
            Return CreateXmlStrForSubList(EnumLedCommand.GETONLINELIST_RESP, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateGETONLINELISTRESP")
        End Try
        Return String.Empty
    End Function

    Public Function CreateGETONLINELISTRESPEx(ByVal tl As List(Of ClassTerminalLoginInfo), ByVal vm As ClassVehicleInfoManager, ByVal dbStr As String, ByVal csn As Integer) As String
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            For Each t As ClassTerminalLoginInfo In tl
                de = New DictionaryEntry
                de.Key = "id"
                ' Terminals without vehicle info fall back to the bare terminal id, so a list can
                ' mix plain ids with "vehicle,tid,group" values.
                Dim tvi As ClassVehicleInfo = vm.GetVehicleInfoByTid(t.terminalID, dbStr, False, True, csn)
                If Not tvi Is Nothing Then
                    de.Value = tvi.VehicleNO & "," & t.terminalID & "," & tvi.groupName
                Else
                    de.Value = t.terminalID
                End If
                nvList.Add(de)
            Next
            Return CreateXmlStrForSubList(EnumLedCommand.GETONLINELIST_RESPEx, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateGETONLINELISTRESPEx")
        End Try
        Return String.Empty
    End Function

    Public Function CreateLoginResp(ByVal isLogin As Boolean) As Byte()
        Try
            Dim nvList As List(Of DictionaryEntry) = New List(Of DictionaryEntry)
            Dim de As DictionaryEntry
            de = New DictionaryEntry
            de.Key = "Result"
            ' Result 0 means success and 1 means failure; Description is empty on success and
            ' "error" on failure.
            If isLogin Then
                de.Value = 0
            Else
                de.Value = 1
            End If
            nvList.Add(de)
            de.Key = "Description"
            de.Value = ""
            If Not isLogin Then
                de.Value = "error"
            End If
            nvList.Add(de)

            Return CreateXmlStr(EnumLedCommand.LOGIN_RESP, GetSN(), nvList)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateLoginResp")
        End Try
        Return emptyData
    End Function

    Public Function GetLEDCmd(ByVal buf() As Byte) As EnumLedCommand
        Try
            Using ms As MemoryStream = New MemoryStream(buf)
                Using reader As XmlReader = XmlReader.Create(ms)
                    Dim isOk As Boolean
                    ' MoveToContent skips the XML declaration and whitespace and lands on the root
                    ' element, whose name attribute holds the command.
                    isOk = reader.MoveToContent <> XmlNodeType.None
                    If isOk Then
                        isOk = reader.MoveToAttribute("name")
                        ' An unknown command name or a missing attribute makes Enum.Parse throw;
                        ' the handler logs it and the method returns none.
                        Return [Enum].Parse(GetType(EnumLedCommand), reader.GetAttribute("name"))
                    End If
                End Using
            End Using
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "GetLEDCmd")
        End Try
        Return EnumLedCommand.none
    End Function

    Public Sub GetLoginInfo(ByVal buf() As Byte, ByRef name As String, ByRef pass As String)
        Try
            ' When the text contains "UTF-8", it is rewritten to declare gb2312 and re-encoded, so
            ' the declared encoding and the actual bytes agree. The check is case-sensitive, so a
            ' lowercase "utf-8" is left as it is.
            Dim s As String = Encoding.GetEncoding("gb2312").GetString(buf)
            If s.Contains("UTF-8") Then
                s = s.Replace("UTF-8", "gb2312")
                buf = Encoding.GetEncoding("gb2312").GetBytes(s)
            End If
            Using ms As MemoryStream = New MemoryStream(buf)
                Using reader As XmlReader = XmlReader.Create(ms)
                    While reader.Read()
                        If reader.Name = "UserID" Then
                            name = reader.ReadElementString("UserID")
                        End If
                        ' Accepts both spellings of the password tag; CreateLoginReqStr writes
                        ' UserPWD.
                        If reader.Name = "UserPwd" OrElse reader.Name = "UserPWD" Then
                            pass = reader.ReadElementString()
                            pass = Encoding.UTF8.GetString(Convert.FromBase64String(pass))
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "GetLoginInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Output shape: Command attributes, a Count equal to the number of entries, then a
    ''' TerminalList holding one element per entry, in list order.
    ''' </summary>
    Public Function CreateXmlStrForSubList(ByVal ledCommand As EnumLedCommand, ByVal commandSN As Integer, ByVal nvList As List(Of DictionaryEntry)) As String
        Try
            Dim doc As XmlDocument = New XmlDocument()
            Dim xmldecl As XmlDeclaration
            xmldecl = doc.CreateXmlDeclaration("1.0", "utf-8", "yes")
            doc.AppendChild(xmldecl)

            Dim xNode As XmlNode = CreateNode(doc, "Command", ledCommand, commandSN)
            AppendElement(doc, xNode, "Count", nvList.Count)
            Dim tNode As XmlNode = CreateNode(doc, "TerminalList")
            xNode.AppendChild(tNode)
            For Each de As DictionaryEntry In nvList
                AppendElement(doc, tNode, de.Key, de.Value)
            Next

            Dim xs As StringBuilder = New StringBuilder()
            ' The XmlWriter emits its own declaration before the element, and since it writes to a
            ' StringBuilder it labels it utf-16.
            Using xw As XmlWriter = XmlWriter.Create(xs)
                xNode.WriteTo(xw)
            End Using
            ' Rewrites the declared encoding to utf-8; the replace covers the whole text, so
            ' element content containing "utf-16" changes too.
            xs.Replace("utf-16", "utf-8")
            Return xs.ToString() + vbCrLf
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateXmlStr")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' The writer's output is copied minus its first three bytes, and CR LF (13, 10) is appended to
    ''' end the message.
    ''' </summary>
    Public Function CreateXmlStr(ByVal ledCommand As EnumLedCommand, ByVal commandSN As Integer, ByVal nvList As List(Of DictionaryEntry)) As Byte()
        Try
            Dim doc As XmlDocument = New XmlDocument()
            Dim xmldecl As XmlDeclaration
            xmldecl = doc.CreateXmlDeclaration("1.0", "utf-8", "yes")
            doc.AppendChild(xmldecl)

            Dim xNode As XmlNode = CreateNode(doc, "Command", ledCommand, commandSN)
            For Each de As DictionaryEntry In nvList
                AppendElement(doc, xNode, de.Key, de.Value)
            Next
            Using ms As MemoryStream = New MemoryStream
                Dim setting As XmlWriterSettings = New XmlWriterSettings
                With setting
                    ' Encoding.UTF8 makes the writer emit the 3-byte byte-order mark at the start
                    ' of the stream, which the copy below drops.
                    .Encoding = Encoding.UTF8
                End With
                Using xw As XmlWriter = XmlWriter.Create(ms, setting)
                    xNode.WriteTo(xw)
                End Using
                Dim buf() As Byte = ms.ToArray
                Dim reBuf() As Byte = New Byte(-1) {}
                ' For example, 50 bytes written become 47 after the mark is removed and 49 after
                ' CR LF is added.
                Array.Resize(reBuf, buf.Length - 3)
                Array.Copy(buf, 3, reBuf, 0, reBuf.Length)
                Dim len As Integer = reBuf.Length
                Array.Resize(reBuf, reBuf.Length + 2)
                reBuf(len) = 13
                reBuf(len + 1) = 10
                Return reBuf
            End Using
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateXmlStr")
        End Try
        Return New Byte(-1) {}
    End Function

    ''' <summary>
    ''' Sets the name attribute to the enum member's name, sn to the given sequence number and
    ''' version to the class constant, in that order.
    ''' </summary>
    Public Function CreateNode(ByVal doc As XmlDocument, ByVal nodeName As String, ByVal subCommandName As EnumLedCommand, ByVal subCommandSN As Integer) As XmlNode
        Try
            Dim nd As XmlNode = doc.CreateNode(XmlNodeType.Element, nodeName, "")
            Dim cmdName As String = [Enum].GetName(GetType(EnumLedCommand), subCommandName)
            AppendAttr(doc, nd, "name", cmdName)
            AppendAttr(doc, nd, "sn", subCommandSN)
            AppendAttr(doc, nd, "version", version)

            Return nd
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateNode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a bare element without attributes, used for the TerminalList wrapper.
    ''' </summary>
    Public Function CreateNode(ByVal doc As XmlDocument, ByVal nodeName As String) As XmlNode
        Try
            Return doc.CreateNode(XmlNodeType.Element, nodeName, "")
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "CreateNode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Callers pass DictionaryEntry keys and values typed Object, which are converted to String on
    ''' the call, so 1 becomes "1".
    ''' </summary>
    Public Sub AppendElement(ByVal doc As XmlDocument, ByVal node As XmlNode, ByVal elementName As String, ByVal elementText As String)
        Try
            Dim el As XmlNode = doc.CreateNode(XmlNodeType.Element, elementName, "")
            ' InnerText stores the value as text, so characters such as < and & are escaped when
            ' the element is written.
            el.InnerText = elementText
            node.AppendChild(el)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "AppendElement")
        End Try
    End Sub

    ''' <summary>
    ''' The sn Integer from CreateNode is converted to its decimal text here.
    ''' </summary>
    Public Sub AppendAttr(ByVal doc As XmlDocument, ByVal node As XmlNode, ByVal attrName As String, ByVal attrValue As String)
        Try
            Dim attr As XmlAttribute = doc.CreateAttribute(attrName)
            attr.Value = attrValue
            node.Attributes.Append(attr)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "AppendAttr")
        End Try
    End Sub

End Class
