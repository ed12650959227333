' Packs a terminal location record (cell IDs, coordinates, timestamp, operation type, Tid, MCC and
' MNC) into a flat byte array and parses it back. ToBytes and FromBytes share one fixed field
' layout, so a change to one must be mirrored in the other. FromBytes also accepts a shorter
' record that ends after the Tid, and then fills MCC and MNC with defaults. Both methods log any
' exception and return Nothing or False instead of throwing. ToString gives a comma-separated text
' view of the same fields.
Imports System.Runtime.InteropServices
Imports System.Text
Imports <xmlns:p="http://www.mapinfo.com/workspace">

Public Class ClassLocInfo
    Implements IDisposable


    'serial int MCC
    Public Property MCC As Integer
    'serial int MNC
    Public Property mnc As EnumChinaTelcom
    'serial uint ILocSub
    Public Property ILocSub As UInteger
    'serial uint ILocCell
    Public Property ILocCell As UInteger

    Public Property Lat As Single
    Public Property Lng As Single

    Public Property CurrentTime As Date
    ''' <summary>
    ''' Counts the characters of Tid, not its UTF-8 bytes, so for non-ASCII text it can differ from
    ''' the length byte that ToBytes writes.
    ''' </summary>
    Public ReadOnly Property TidLen As Byte
        Get
            Return Tid.Length
        End Get
    End Property
    Public Property Tid As String = String.Empty

    Public Property LocOpr As EnumLocOpr


    ''' <summary>
    ''' Fields are written back to back with no padding, and multi-byte values use BitConverter's
    ''' native byte order, so any reader must take the same offsets and byte order.
    ''' </summary>
    Public Function ToBytes() As Array 'ILocSub(4)+ILocCell(4)+LNg(4)+Lat(4)+CurrentTime(8)+OperateType(1)+tidLen(1)+Tid(tidLen)+MCC(4)+MNC(1))
        Try
            Dim iPos As Int32 = 0
            ' The buffer holds 31 + the UTF-8 byte length of Tid: 26 fixed bytes before Tid plus 5 for MCC and
            ' MNC. An 11-character ASCII Tid gives 42 bytes.
            Dim tidBytes As Byte() = UTF8Encoding.UTF8.GetBytes(Tid)
            Dim bytes(25 + tidBytes.Length + 1 - 1 + 4 + 1 + 1 - 1) As Byte
            Dim _bys As Byte() = BitConverter.GetBytes(ILocSub)
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += _bys.Length

            _bys = BitConverter.GetBytes(ILocCell)
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += _bys.Length

            _bys = BitConverter.GetBytes(Lng)
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += _bys.Length

            _bys = BitConverter.GetBytes(Lat)
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += _bys.Length

            ' The timestamp is stored as an 8-byte OLE Automation date double, and FromBytes
            ' reverses it with Date.FromOADate.
            _bys = BitConverter.GetBytes(CurrentTime.ToOADate)
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += _bys.Length

            ' LocOpr and the Tid length take one byte each. A value above 255, such as a Tid of
            ' 256 UTF-8 bytes, throws on the conversion, lands in the Catch and makes the method
            ' return Nothing.
            bytes(iPos) = LocOpr : iPos += 1

            bytes(iPos) = tidBytes.Length : iPos += 1
            _bys = tidBytes
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += _bys.Length

            ' MCC
            _bys = BitConverter.GetBytes(MCC)
            Array.Copy(_bys, 0, bytes, iPos, _bys.Length)
            iPos += 4
            ' MNC is the last byte, so the buffer is exactly full at this point.
            bytes(iPos) = mnc
            iPos += 1

            iPos = 0 : _bys = Nothing
            Return bytes


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Properties are assigned as parsing goes. If a later read throws, the fields set before it
    ''' keep their new values while the method returns False.
    ''' </summary>
    Public Function FromBytes(ByVal b() As Byte) As Boolean


        Try
            Dim iPos As Int32 = 0

            ' This check uses the incoming Tid length, stored at offset 25 of the record.
            If b.Length < 26 OrElse b.Length < 26 + b(25) Then Return False
            Dim loc, cell As UInt32
            loc = BitConverter.ToUInt32(b, iPos) : iPos += 4
            cell = BitConverter.ToUInt32(b, iPos)
            ILocSub = loc
            ILocCell = cell
            cell = Nothing : loc = Nothing

            iPos += 4
            Lng = BitConverter.ToSingle(b, iPos) : iPos += 4
            Lat = BitConverter.ToSingle(b, iPos) : iPos += 4
            CurrentTime = Date.FromOADate(BitConverter.ToDouble(b, iPos)) : iPos += 8
            LocOpr = b(iPos) : iPos += 1
            Dim tidLength = b(iPos)
            iPos += 1
            Tid = UTF8Encoding.UTF8.GetString(b, iPos, tidLength) : iPos += tidLength

            ' MCC and MNC are read only when at least five bytes remain after the Tid. With an
            ' 11-byte Tid, a 37-byte record ends at offset 37 and gets the defaults, while the
            ' 42-byte form reads both values.
            If b.Length > iPos + 4 Then
                MCC = BitConverter.ToInt32(b, iPos) : iPos += 4
                mnc = b(iPos)
            Else
                ' The literal 0460 is the decimal number 460, because VB does not treat a leading
                ' zero as octal.
                MCC = 0460 : mnc = EnumChinaTelcom.移动
            End If

            iPos = 0

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FromBytesLoc:" & BitConverter.ToString(b))
        End Try


        Return False
    End Function


    Public Overrides Function ToString() As String
        Dim op As Byte = LocOpr
        ' The text order differs from the binary order: here the Tid length and the Tid come
        ' before the operation byte.
        Return ILocSub & "," & ILocCell & "," & Lng & "," & Lat & "," & CurrentTime & "," & TidLen & "," & Tid & "," & op & "," & MCC & "," & CType(mnc, Byte)
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Resets the location fields to their defaults only on the first call; later calls just
        ' set the flag again.
        If Not Me.disposedValue Then
            If disposing Then
                With Me
                    .CurrentTime = Nothing
                    .Lat = Nothing
                    .Lng = Nothing
                    .LocOpr = Nothing
                    .ILocCell = Nothing
                    .ILocSub = Nothing
                    .Tid = Nothing

                End With
            End If
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
