''' <summary>
''' 替身(stand-in)：AMBE 声码器。真正的 AMBE 解码是设备(声码器芯片)的工作，这里得不到，
''' 本类只按帧给出 PCM，帧长与采样数与 AMBE+2 3600 bps 一致：每帧 9 字节、20 ms，
''' 解出 160 个 16 位采样(8 kHz)。它不还原语音，而是由帧字节算出一段正弦音：
''' 第 1 字节定音高(200 Hz + 10 Hz × 值)，第 2 字节定音量(值 × 64)，全零帧为静音。
''' 相位在帧间连续，所以一段录音解出连贯的音。
''' </summary>
Public Class AmbeDecoder
    ''' <summary>
    ''' 一帧 AMBE 数据的字节数
    ''' </summary>
    Public Const FrameSize As Integer = 9
    ''' <summary>
    ''' 一帧解出的采样数(8 kHz × 20 ms)
    ''' </summary>
    Public Const SamplesPerFrame As Integer = 160
    Public Const SampleRate As Integer = 8000

    Private phase As Double = 0

    Public Function DecodeFrame(ByVal frame As Byte()) As Short()
        Dim samples(SamplesPerFrame - 1) As Short
        Dim frequency As Double = 200 + 10 * frame(0)
        Dim amplitude As Double = frame(1) * 64
        For i As Integer = 0 To SamplesPerFrame - 1
            samples(i) = CShort(Math.Round(amplitude * Math.Sin(phase)))
            phase += 2 * Math.PI * frequency / SampleRate
        Next
        phase = phase Mod (2 * Math.PI)
        Return samples
    End Function
End Class
