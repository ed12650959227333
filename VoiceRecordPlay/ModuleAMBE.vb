''' <summary>
''' 通话录音(AMBE 帧)转 WAV
''' </summary>
Module ModuleAMBE
    ''' <summary>
    ''' 按声码器帧长把录音切成帧(末尾不足一帧的字节丢弃)，逐帧解码，按序拼接 16 位 PCM，
    ''' 再用 ClassPCMWavConverter 加上 8 kHz 单声道 WAV 头。
    ''' </summary>
    Public Function BatchDecodeAMBE2Wav(ByVal data As Byte()) As Byte()
        ' One decoder instance serves every frame in recording order, so any state it keeps
        ' between frames carries from one frame to the next.
        Dim decoder As New AmbeCodec.AmbeDecoder
        Dim frameSize As Integer = AmbeCodec.AmbeDecoder.FrameSize
        ' Integer division drops a trailing partial frame; with fewer bytes than one frame,
        ' frameCount is 0, pcm(-1) is an empty array, and only the converter's output for empty
        ' PCM comes back.
        Dim frameCount As Integer = data.Length \ frameSize
        ' Two bytes per 16-bit sample.
        Dim frameBytes As Integer = AmbeCodec.AmbeDecoder.SamplesPerFrame * 2
        ' Sized once up front, so DecodeFrame must return no more than SamplesPerFrame samples per
        ' frame, or its bytes spill into the next frame's slot or past the end.
        Dim pcm(frameCount * frameBytes - 1) As Byte
        ' Reused for every frame; Array.Copy overwrites all frameSize bytes each pass, so no bytes
        ' from the previous frame remain.
        Dim frame(frameSize - 1) As Byte
        For i As Integer = 0 To frameCount - 1
            Array.Copy(data, i * frameSize, frame, 0, frameSize)
            ' Frame i's samples go to pcm starting at i * frameBytes, which keeps the decoded
            ' audio in the same order as the frames.
            Dim samples As Short() = decoder.DecodeFrame(frame)
            ' 16 位采样按小端字节序写入，与 WAV 相同
            For j As Integer = 0 To samples.Length - 1
                ' Low byte first; And &HFF keeps the two's-complement bits, so sample -2 (&HFFFE)
                ' gives &HFE here and &HFF on the next line.
                pcm(i * frameBytes + j * 2) = CByte(samples(j) And &HFF)
                ' Shift is arithmetic on Short, and the mask discards the sign-extended upper bits
                ' before CByte, so negative samples never overflow the conversion.
                pcm(i * frameBytes + j * 2 + 1) = CByte((samples(j) >> 8) And &HFF)
            Next
        Next
        ' A new converter per call; the PCM array is handed over whole.
        Return New ClassPCMWavConverter().Escape(pcm)
    End Function
End Module
