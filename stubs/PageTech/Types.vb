' Stand-in for the outside PCL converter library (PageTech.PclConvert), which can't be had here:
' the types that PclPdf_Net passes to and from PTConvert.
Namespace PageTech.PclConvert

    Public Enum ePclStatus
        ICONV_OK = 0
        ICONV_DATA_MISSING = 1
        ICONV_INPUT_ERROR = 2
        ICONV_OUTPUT_ERROR = 3
        ICONV_PAGE_NOT_FOUND = 4
    End Enum

    Public Enum ePreferenceItem
        kImmediateBackEnd
        kEnableLUTColour
        kEnableLUTLinear
        kUseRendererHints
        kSTATIC_1_024
    End Enum

    Public Structure pdfInfoNR
        Public szAuthor As String
        Public szCreator As String
        Public szSubject As String
        Public szTitle As String
        Public szKeywords As String
    End Structure

    Public Structure pdfPrefsNR
        Public Enum ePageLayout
            kLayoutSinglePage = PdfSharp.Pdf.PdfPageLayout.SinglePage
        End Enum
        Public Enum ePageMode
            kUseNone = PdfSharp.Pdf.PdfPageMode.UseNone
        End Enum
        Public Enum eScaleMode
            kFitToMargins
        End Enum
        <Flags> Public Enum ePdfOptionMasks
            kUseThumbs = 1
            kOpenFirstPage = 2
        End Enum
        Public pagelayout As ePageLayout
        Public pagemode As ePageMode
        Public scale As eScaleMode
        Public flags As ePdfOptionMasks
    End Structure

    Public Structure SCBackR
        Public Enum eStatusCallbackOperation
            kStarting
            kScanInfoStatus
            kCommand
            kCurrentState
            kDoneStatus
            kFontStatus
            kPageEnd
        End Enum
        Public iOperation As eStatusCallbackOperation
        Public pName As String
    End Structure

    Public Delegate Function StatusCallbackDelegate(ByRef pStatus As SCBackR) As Integer

End Namespace
