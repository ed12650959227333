Imports System.Net.Sockets

''' <summary>
''' 一块大缓冲区切成等长的片，供 ClassTcpServerAr 的每个 SocketAsyncEventArgs 收发用。
''' One large buffer cut into equal slices, one slice per SocketAsyncEventArgs of ClassTcpServerAr.
''' </summary>
Public Class BufferManager
    Private m_numBytes As Integer
    Private m_buffer As Byte()
    Private m_currentIndex As Integer
    Private m_bufferSize As Integer

    Public Sub New(ByVal totalBytes As Integer, ByVal bufferSize As Integer)
        m_numBytes = totalBytes
        m_currentIndex = 0
        m_bufferSize = bufferSize
    End Sub

    Public Sub InitBuffer()
        m_buffer = New Byte(m_numBytes - 1) {}
    End Sub

    ''' <summary>
    ''' 给 args 分一片缓冲；缓冲已分完时返回 False。
    ''' </summary>
    Public Function SetBuffer(ByVal args As SocketAsyncEventArgs) As Boolean
        If (m_numBytes - m_bufferSize) < m_currentIndex Then
            Return False
        End If
        args.SetBuffer(m_buffer, m_currentIndex, m_bufferSize)
        m_currentIndex += m_bufferSize
        Return True
    End Function
End Class
