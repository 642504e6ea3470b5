' Stand-in for the MSXML2 COM library's DOMDocument40Class: an XML DOM document, here the .NET
' System.Xml.XmlDocument (the program only declares a field of this type).
Namespace MSXML2

    Public Class DOMDocument40Class
        Inherits System.Xml.XmlDocument
    End Class

End Namespace
