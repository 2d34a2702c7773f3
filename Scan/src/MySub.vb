Module MySub
    Public Enum CaptureType
        pNormalCapture
        pTimingCapture
        pWiseCapture
        pDocument
        pCopyImage
        pBarcodeRecognite
        pSinglePDF
        pMultiPDF
        pIdCard
    End Enum

    ''' <summary>
    ''' The capture mode the next frame is handled in.
    ''' </summary>
    Public mCaptureType As CaptureType
End Module
