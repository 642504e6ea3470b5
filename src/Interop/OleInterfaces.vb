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
    Friend Interface IComSite
        Sub Show()
        Sub Configure(ByVal flags As UInteger, ByVal kind As UInteger, ByRef result As Object)
        Sub Negotiate(ByRef container As Object)
        Sub Hide()
        Sub SetVisible(ByVal visible As Boolean)
        Sub Close()
    End Interface

    ''' <summary>
    ''' The same vtable-order rule applies here. Resume and Step are bracketed because they are VB
    ''' keywords.
    ''' </summary>
    <ComImport(), _
     InterfaceType(ComInterfaceType.InterfaceIsIUnknown), _
     Guid("00000112-0000-0000-C000-000000000046"), _
     ComVisible(False)> _
    Friend Interface IComDataTransfer
        Sub AttachSite(ByVal site As IComSite)
        Sub DetachSite(ByRef site As IComSite)
        Sub Bind(ByVal source As Object, ByVal target As Object)
        Sub Start(ByVal options As UInteger)
        Sub [Resume](ByVal options As UInteger, ByVal data As Object)
        Sub [Step](ByVal first As UInteger, ByVal second As UInteger, ByVal data As Object)
        Sub Enter(ByVal dataObject As System.Windows.Forms.IDataObject, ByVal create As Boolean, ByVal reserved As UInteger)
        Sub Over(ByVal reserved As UInteger, ByRef dataObject As System.Windows.Forms.IDataObject)
        Sub Drop(ByVal verb As UInteger, ByVal first As UInteger, ByVal site As Object, ByVal index As UInteger, ByVal parentHandle As UInteger, ByVal area As UInteger)
        Sub Cancel(ByRef result As Object)
        Sub Reset()
        Sub Save()
        Sub Load(ByVal state As UInteger)
        Sub Move(ByVal first As UInteger, ByVal second As UInteger)
        Sub Resize(ByVal width As UInteger, ByVal height As UInteger)
        Sub Scroll(ByVal first As UInteger, ByVal second As UInteger)
        Sub Notify(ByVal sink As Object, ByVal cookie As UInteger)
        Sub Pause(ByVal cookie As UInteger)
        Sub Refresh(ByRef result As Object)
        Sub Align(ByVal first As UInteger, ByVal second As UInteger)
        Sub Register(ByVal target As Object)
    End Interface

End Namespace
