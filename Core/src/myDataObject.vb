''' <summary>
''' Serves a bitmap to COM callers through IDataObject, and only GetData does real work. SetImage
''' replaces the held bitmap from a file or an Image, disposes the previous one, and fills
''' mpFormatetc to describe the bitmap as CF_BITMAP content in a GDI handle. GetData hands out that
''' bitmap as a fresh GDI handle when asked for that format. The other interface methods trace their
''' name and return a fixed result. Until a SetImage call succeeds, the held bitmap is an empty 16
''' by 16 one.
''' </summary>
Public Class myDataObject
    Implements IDataObject
    ''' <summary>
    ''' Starts as a small bitmap so GetData has something to serve and SetImage has something to
    ''' dispose before any image is set.
    ''' </summary>
    Private mBitmap As New System.Drawing.Bitmap(16, 16)
    ''' <summary>
    ''' Describes the offered format; it keeps default values until a SetImage call succeeds.
    ''' </summary>
    Public mpFormatetc As New FORMATETC
    ''' <summary>
    ''' These are HRESULT values, held as UInt32 to match the interface's return type; the failure
    ''' codes have the top bit set.
    ''' </summary>
    Const S_OK As UInt32 = 0 ' Success Code 
    Const E_POINTER As UInt32 = &H80004003UL ' Invalid pointer 
    Const E_NOTIMPL As UInt32 = &H80004001UL ' Not implemented 
    Const E_FAIL As UInt32 = &H80004005UL
    Const DV_E_FORMATETC As UInt32 = &H80040064UL ' Invalid FORMATETC structure
#Region "Implementation of IDataObject"
    Public Function GetData(ByRef pFormatetc As FORMATETC, ByRef pMedium As STGMEDIUM) As UInt32 Implements IDataObject.GetData
        Dim hBitmap As IntPtr
        ' Only a bitmap in a GDI handle is offered; any other format or medium is refused.
        If pFormatetc.cfFormat <> CLIPFORMAT.CF_BITMAP OrElse (pFormatetc.tymed And TYMED.TYMED_GDI) = 0 Then Return DV_E_FORMATETC
        ' Every call creates a new GDI bitmap handle.
        hBitmap = mBitmap.GetHbitmap()
        ' No release object is given, so under STGMEDIUM rules the receiver owns the handle and
        ' frees it.
        pMedium.tymed = TYMED.TYMED_GDI
        pMedium.unionmember = hBitmap
        pMedium.pUnkForRelease = IntPtr.Zero
        Return S_OK
    End Function

    Public Function GetDataHere(ByRef pFormatetc As FORMATETC, ByRef pMedium As STGMEDIUM) As UInt32 Implements IDataObject.GetDataHere
        Trace.WriteLine("GetDataHere")
        ' Clears the output medium so the caller gets no stale contents along with E_NOTIMPL.
        pMedium = New STGMEDIUM
        Return E_NOTIMPL
    End Function

    Public Function QueryGetData(ByRef pFormatetc As FORMATETC) As UInt32 Implements IDataObject.QueryGetData
        Trace.WriteLine("QueryGetData")
        Return E_NOTIMPL
    End Function
    Public Function GetCanonicalFormatEtc(ByRef pFormatetcIn As FORMATETC, ByRef pFormatetcOut As FORMATETC) As UInt32 Implements IDataObject.GetCanonicalFormatEtc
        Trace.WriteLine("GetCanonicalFormatEtc")
        pFormatetcOut = New FORMATETC
        Return E_NOTIMPL
    End Function
    Public Function SetData(ByRef pFormatetc As FORMATETC, ByRef pMedium As STGMEDIUM, ByVal fRelease As Boolean) As UInt32 Implements IDataObject.SetData
        Trace.WriteLine("SetData")
        Return S_OK
    End Function
    Public Function EnumFormatEtc(ByVal dwDirection As UInt32, ByVal penum As IEnumFORMATETC) As UInt32 Implements IDataObject.EnumFormatEtc
        Trace.WriteLine("EnumFormatEtc")
        Return S_OK
    End Function
    Public Function DAdvise(ByRef pFormatetc As FORMATETC, ByVal advf As Integer, ByVal pAdvSink As IAdviseSink, ByRef pdwConnection As UInt32) As UInt32 Implements IDataObject.DAdvise
        Trace.WriteLine("DAdvise")
        pdwConnection = 0
        Return E_NOTIMPL
    End Function
    Public Function DUnadvise(ByVal dwConnection As UInt32) As UInt32 Implements IDataObject.DUnadvise
        Trace.WriteLine("DUnadvise")
        Return E_NOTIMPL
    End Function
    Public Function EnumDAdvise(ByRef ppenumAdvise As IEnumSTATDATA) As UInt32 Implements IDataObject.EnumDAdvise
        Trace.WriteLine("EnumDAdvise")
        ppenumAdvise = Nothing
        Return E_NOTIMPL
    End Function
#End Region
    Public Sub SetImage(ByVal strFilename As String)
        Try
            ' The old bitmap is disposed only after the new one loads, so a failed load keeps both
            ' the previous image and the previous format.
            Dim old As System.Drawing.Bitmap = mBitmap
            ' The True argument applies the color management embedded in the file.
            mBitmap = System.Drawing.Bitmap.FromFile(strFilename, True)
            old.Dispose()
            mpFormatetc.cfFormat = CLIPFORMAT.CF_BITMAP
            mpFormatetc.ptd = IntPtr.Zero
            mpFormatetc.dwAspect = DVASPECT.DVASPECT_CONTENT
            ' An lindex of -1 selects the whole content, as DVASPECT_CONTENT requires.
            mpFormatetc.lindex = -1
            mpFormatetc.tymed = TYMED.TYMED_GDI
        Catch
        End Try
    End Sub
    Public Sub SetImage(ByVal image As System.Drawing.Image)
        Try
            Dim old As System.Drawing.Bitmap = mBitmap
            ' The given image is copied into a new bitmap, so the caller may dispose its own image
            ' afterwards.
            mBitmap = New System.Drawing.Bitmap(image)
            old.Dispose()
            mpFormatetc.cfFormat = CLIPFORMAT.CF_BITMAP
            mpFormatetc.ptd = IntPtr.Zero
            mpFormatetc.dwAspect = DVASPECT.DVASPECT_CONTENT
            mpFormatetc.lindex = -1
            mpFormatetc.tymed = TYMED.TYMED_GDI
        Catch
        End Try

    End Sub
End Class
