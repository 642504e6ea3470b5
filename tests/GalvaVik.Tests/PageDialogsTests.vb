Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI

Public Class PageDialogsTests

    ' The page selection step's properties view: edits only mark the page changed, and a changed
    ' page is handed on for rebuilding when another page takes its place (an unchanged one is not).
    <Fact>
    Public Sub ChangedPageIsRebuiltWhenAnotherPageReplacesIt()
        Dim view As New PagePropertiesSelection()
        Dim rebuilt As New List(Of PreDefinedPageProperties)
        AddHandler view.RebuildPage, Sub(page As PreDefinedPageProperties) rebuilt.Add(page)

        Dim first As New PreDefinedPageProperties()
        Dim second As New PreDefinedPageProperties()
        Dim third As New PreDefinedPageProperties()

        view.InitializeUI(first, Nothing, False)
        first.PagePanelProps.Changed = True
        view.InitializeUI(second, Nothing, False)
        view.InitializeUI(third, Nothing, False)

        Assert.Same(first, Assert.Single(rebuilt))
        Assert.Same(third, view.PredefinedPage)
    End Sub

End Class
