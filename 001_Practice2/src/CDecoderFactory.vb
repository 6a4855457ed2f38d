''' <summary>
''' Maps a DecoderType to a new decoder built with the given app mode, returning a fresh instance on
''' each call.
''' </summary>
Public Module CDecoderFactory

    Public Function CreateDecoder(ByVal pType As DecoderType, ByVal pMode As CDecoder_Base.AppModeType) As CDecoder_Base
        Select Case pType
            Case DecoderType.Mylaps
                Return New CDecoderMylaps(pMode)
            Case DecoderType.MylapsLAN
                Return New CDecoderMylapsLAN(pMode)
            Case DecoderType.ICTag
                Return New CDecoderICTag(pMode)
        End Select
        ' Any value without a Case throws.
        Throw New ArgumentException($"未対応のDecoderType: {pType}")
    End Function


End Module
