' Renders a field statistic as a Label. The constructor only sets the base class type and
' RenderPrimaryTag defers entirely to ImlComponent, so the output depends on that base rendering
' and the CDF attributes.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlBuilder
Imports BaseClasses.Data.BaseApplicationException
Imports BaseClasses.Resources
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Procedures.SiteApplicationProcedure

Namespace Designer.CodeGenerator

    Public Class ImlFieldStatistic
        Inherits Designer.CodeGenerator.ImlComponent

        Public Sub New()
            Me.BaseClassType = "Label"
        End Sub

        Protected Overrides Sub RenderPrimaryTag()
            MyBase.RenderPrimaryTag()
        End Sub

    End Class

End Namespace
