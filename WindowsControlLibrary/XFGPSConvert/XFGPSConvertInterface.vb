Namespace XFGPSConvert

    ''' <summary>
    ''' XML element names come from Enum.GetName, so no two members of one enum share a value.
    ''' </summary>
    Public Enum EnumXFXMLCommand
        MsgType = 0
        MsgSendTime = 1
        MsgContent = 2
        IMGDATA = 23
    End Enum

    Public Enum EnumXFXMLSubCommand
        SJHM = 0
        CPH = 1
        X = 2
        Y = 3
        FX = 4
        SD = 5
        CLZT = 6
        IMGDECODERAW = 7            '按自动解码后的图形数据输出

    End Enum

End Namespace
