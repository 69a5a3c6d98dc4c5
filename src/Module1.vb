' Wraps one shared PTConvert instance that converts PCL either to a PDF file or to an in-memory
' bitmap handle. Each conversion installs a status callback on pc just before the library call and
' clears it with Nothing right after, so the callback applies only to that call. ConvertPclToPdf
' first pushes rendering preferences, PDF metadata and PDF viewing preferences into pc, and then
' converts at 300 dpi. GetHBM renders to a bitmap at 300 by 300 and returns a zero handle on
' failure, and FreeHDib releases such a handle through the same instance.
Imports PageTech.PclConvert

Module Module1
    ''' <summary>
    ''' One instance serves the whole module, and settings are made on it rather than passed with
    ''' each call, so every function here works on the same converter state.
    ''' </summary>
    Dim pc As New PageTech.PclConvert.PTConvert

    Public Sub FreeHDib(ByVal hDib As IntPtr)
        ' A return of 0 from pcl32DisposeHandle counts as failure and is reported in a message
        ' box.
        If (0 = pc.pcl32DisposeHandle(hDib)) Then MsgBox("Free failed")
    End Sub
    ''' <summary>
    ''' Status callback for GetHBM; it shows the status name in a message box only when a page ends,
    ''' and it always returns ICONV_OK.
    ''' </summary>
    Public Function HandleStatus(ByRef pStatus As SCBackR) As Integer

        If (pStatus.iOperation = SCBackR.eStatusCallbackOperation.kPageEnd) Then
            MsgBox(pStatus.pName)
        End If

        Return (ePclStatus.ICONV_OK)

    End Function
    Function GetHBM(ByVal SPcl As String, ByVal hdc As IntPtr) As IntPtr
        Dim res As Integer
        Dim TheDib As IntPtr
        Dim CallBack As New StatusCallbackDelegate(AddressOf HandleStatus)


        pc.pcl32SetStatusCallback(CallBack)
        res = pc.pcl32pcl2MemHDCBitmap( _
                SPcl, _
                hdc, _
                TheDib, _
                1, _
                300, 300, 0)

        ' ICONV_DATA_MISSING counts as success, like ICONV_OK. Any other code is shown, and the
        ' handle is forced to IntPtr.Zero so callers receive zero on failure.
        If ((res <> ePclStatus.ICONV_OK) And (res <> ePclStatus.ICONV_DATA_MISSING)) Then
            MsgBox("res = " & res.ToString)
            TheDib = IntPtr.Zero
        End If

        'set the status callback back the way we found it
        pc.pcl32SetStatusCallback(Nothing)

        GetHBM = TheDib


    End Function
    ''' <summary>
    ''' Callback used during PDF conversion; whatever the operation, it returns ICONV_OK.
    ''' </summary>
    Public Function HandlePdfStatus(ByRef pStatus As SCBackR) As Integer

        If (pStatus.iOperation <> SCBackR.eStatusCallbackOperation.kStarting And _
            pStatus.iOperation <> SCBackR.eStatusCallbackOperation.kScanInfoStatus And _
            pStatus.iOperation <> SCBackR.eStatusCallbackOperation.kCommand And _
            pStatus.iOperation <> SCBackR.eStatusCallbackOperation.kCurrentState And _
            pStatus.iOperation <> SCBackR.eStatusCallbackOperation.kDoneStatus And _
            pStatus.iOperation = SCBackR.eStatusCallbackOperation.kFontStatus) Then

        End If

        Return (ePclStatus.ICONV_OK)

    End Function
    Function ConvertPclToPdf(ByVal SrcPcl As String, ByVal DstPdf As String) As Integer

        Dim CallBack As New StatusCallbackDelegate(AddressOf HandlePdfStatus)
        Dim pdfInfo As New pdfInfoNR
        Dim pdfPrefs As New pdfPrefsNR
        Dim res As Integer = 0

        'set the output configuration
        'This is one possibility - other options include directly passing these preferences including the load library,
        'or storing the preferences in a configuration file.
        'basically, anything that enables the values of the options to be passed to the library will work.

        'Set Immediate Page Pass Through for PCL Bitmaops
        pc.pcl32SetPreference(ePreferenceItem.kImmediateBackEnd, 0)
        'Don't use colour LUT for color correction
        pc.pcl32SetPreference(ePreferenceItem.kEnableLUTColour, 0)
        'Don't use colour LUT for linearization
        pc.pcl32SetPreference(ePreferenceItem.kEnableLUTLinear, 0)

        'Pdf runs in lower resolution unless you turn this on
        'only turn this on when building for a platform which supports configuration of the rendering / backend
        'This is because the Viewing Devices always pass through
        pc.pcl32SetPreference(ePreferenceItem.kUseRendererHints, 1)

        ' This is an undocumented setting which will never be documented
        ' Disable Coslot - experiment with having this turned off.
        pc.pcl32SetPreference(ePreferenceItem.kSTATIC_1_024, 0)

        'Set the PDF Meta Data required of the Pdf output interface
        pdfInfo.szAuthor = "The Author"
        pdfInfo.szCreator = "The Creator"
        pdfInfo.szSubject = "The Subject"
        pdfInfo.szTitle = "The Title"
        pdfInfo.szKeywords = "Keyword1 Keyword2 Keyword3"
        pc.pcl32SetPdfInfoData(pdfInfo)

        'Set the PDF viewing options in a prefs structure
        'if you don't set this, then different browsers / installations may have different defaults
        pdfPrefs.pagelayout = pdfPrefsNR.ePageLayout.kLayoutSinglePage
        pdfPrefs.pagemode = pdfPrefsNR.ePageMode.kUseNone
        pdfPrefs.scale = pdfPrefsNR.eScaleMode.kFitToMargins
        pdfPrefs.flags = pdfPrefsNR.ePdfOptionMasks.kUseThumbs Or pdfPrefsNR.ePdfOptionMasks.kOpenFirstPage
        pc.pcl32SetPdfPreferences(pdfPrefs)


        pc.pcl32SetStatusCallback(CallBack)

        'convert the PCL to pdf
        res = pc.pcl32pcl2PdfRaster(SrcPcl, DstPdf, 300, 0, 0)
        pc.pcl32SetStatusCallback(Nothing)

        ' Returns the library's raw status code, and GoPdf_Click decides which codes count as
        ' success.
        ConvertPclToPdf = res

    End Function

End Module
