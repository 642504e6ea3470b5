' Stand-in for the product's ApplicationInstaller library: the installer assembly that a generated
' application's MSI setup project (Deploy > Generate Deployment Installer) carries as its custom
' action. The designer only copies it beside the setup project and reads its assembly name and
' version; this plain stand-in is an installer with no actions of its own.
Imports System.ComponentModel
Imports System.Configuration.Install

Namespace ApplicationInstaller

    <RunInstaller(True)>
    Public Class ApplicationInstaller
        Inherits Installer
    End Class

End Namespace
