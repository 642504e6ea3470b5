Imports GalvaVik
Imports System.Runtime.InteropServices

Namespace Global.Interop

    ''' <summary>
    ''' With ComImport and InterfaceIsIUnknown, calls go through vtable slots in declaration order.
    ''' Reordering, inserting or removing a method shifts every later slot.
    ''' </summary>
    <ComImport(), _
     InterfaceType(ComInterfaceType.InterfaceIsIUnknown), _
     Guid("00000118-0000-0000-C000-000000000046"), _
     ComVisible(False)> _
    Friend Interface IOleClientSite
        ''' <summary>
        ''' IUnknown's QueryInterface, AddRef and Release fill slots 0 to 2, so SaveObject is slot 3
        ''' and RequestNewObjectLayout is slot 8; no method here has PreserveSig, so a failing
        ''' HRESULT is raised as a COMException instead of being returned.
        ''' </summary>
        Sub SaveObject()
        ''' <summary>
        ''' ByRef lets the callee write an object reference back, which the runtime wraps for
        ''' managed use.
        ''' </summary>
        Sub GetMoniker(ByVal dwAssign As UInteger, ByVal dwWhichMoniker As UInteger, ByRef ppmk As Object)
        Sub GetContainer(ByRef ppContainer As Object)
        Sub ShowObject()
        ''' <summary>
        ''' Boolean is marshaled by default as a four-byte Win32 BOOL.
        ''' </summary>
        Sub OnShowWindow(ByVal fShow As Boolean)
        Sub RequestNewObjectLayout()
    End Interface

    ''' <summary>
    ''' The same vtable-order rule applies here.
    ''' </summary>
    <ComImport(), _
     InterfaceType(ComInterfaceType.InterfaceIsIUnknown), _
     Guid("00000112-0000-0000-C000-000000000046"), _
     ComVisible(False)> _
    Friend Interface IOleObject
        ''' <summary>
        ''' Counting from slot 3 after IUnknown, these 21 methods run through slot 23, ending with
        ''' SetColorScheme; passing a managed IOleClientSite here hands the object a COM pointer to
        ''' it.
        ''' </summary>
        Sub SetClientSite(ByVal pClientSite As IOleClientSite)
        ''' <summary>
        ''' The client site comes back through ByRef, typed as the interface above, so calls on it
        ''' use that interface's slot layout.
        ''' </summary>
        Sub GetClientSite(ByRef ppClientSite As IOleClientSite)
        Sub SetHostNames(ByVal szContainerApp As Object, ByVal szContainerObj As Object)
        Sub Close(ByVal dwSaveOption As UInteger)
        Sub SetMoniker(ByVal dwWhichMoniker As UInteger, ByVal pmk As Object)
        Sub GetMoniker(ByVal dwAssign As UInteger, ByVal dwWhichMoniker As UInteger, ByVal ppmk As Object)
        Sub InitFromData(ByVal pDataObject As System.Windows.Forms.IDataObject, ByVal fCreation As Boolean, ByVal dwReserved As UInteger)
        Sub GetClipboardData(ByVal dwReserved As UInteger, ByRef ppDataObject As System.Windows.Forms.IDataObject)
        Sub DoVerb(ByVal iVerb As UInteger, ByVal lpmsg As UInteger, ByVal pActiveSite As Object, ByVal lindex As UInteger, ByVal hwndParent As UInteger, ByVal lprcPosRect As UInteger)
        Sub EnumVerbs(ByRef ppEnumOleVerb As Object)
        Sub Update()
        Sub IsUpToDate()
        Sub GetUserClassID(ByVal pClsid As UInteger)
        Sub GetUserType(ByVal dwFormOfType As UInteger, ByVal pszUserType As UInteger)
        Sub SetExtent(ByVal dwDrawAspect As UInteger, ByVal psizel As UInteger)
        Sub GetExtent(ByVal dwDrawAspect As UInteger, ByVal psizel As UInteger)
        Sub Advise(ByVal pAdvSink As Object, ByVal pdwConnection As UInteger)
        Sub Unadvise(ByVal dwConnection As UInteger)
        Sub EnumAdvise(ByRef ppenumAdvise As Object)
        Sub GetMiscStatus(ByVal dwAspect As UInteger, ByVal pdwStatus As UInteger)
        Sub SetColorScheme(ByVal pLogpal As Object)
    End Interface

End Namespace
