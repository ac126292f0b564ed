Imports System.Runtime.InteropServices

''' <summary>
''' The OLE data-exchange interface in the form myDataObject implements it: every member returns
''' its HRESULT, in the order of the COM vtable.
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("0000010e-0000-0000-C000-000000000046")> _
Public Interface IDataObject
    <PreserveSig()> Function GetData(ByRef pFormatetc As FORMATETC, ByRef pMedium As STGMEDIUM) As UInt32
    <PreserveSig()> Function GetDataHere(ByRef pFormatetc As FORMATETC, ByRef pMedium As STGMEDIUM) As UInt32
    <PreserveSig()> Function QueryGetData(ByRef pFormatetc As FORMATETC) As UInt32
    <PreserveSig()> Function GetCanonicalFormatEtc(ByRef pFormatetcIn As FORMATETC, ByRef pFormatetcOut As FORMATETC) As UInt32
    <PreserveSig()> Function SetData(ByRef pFormatetc As FORMATETC, ByRef pMedium As STGMEDIUM, ByVal fRelease As Boolean) As UInt32
    <PreserveSig()> Function EnumFormatEtc(ByVal dwDirection As UInt32, ByVal penum As IEnumFORMATETC) As UInt32
    <PreserveSig()> Function DAdvise(ByRef pFormatetc As FORMATETC, ByVal advf As Integer, ByVal pAdvSink As IAdviseSink, ByRef pdwConnection As UInt32) As UInt32
    <PreserveSig()> Function DUnadvise(ByVal dwConnection As UInt32) As UInt32
    <PreserveSig()> Function EnumDAdvise(ByRef ppenumAdvise As IEnumSTATDATA) As UInt32
End Interface

''' <summary>
''' Standard clipboard formats.
''' </summary>
Public Enum CLIPFORMAT As Short
    CF_BITMAP = 2
End Enum
