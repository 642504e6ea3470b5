<?xml version="1.0" encoding="utf-8"?>
<!-- Visual Basic code of a page or user control, from its component definition.
     gMode: Page, PageControls, UserControl, UserControlControls or IUserControl.
     A page's controls are declared from its markup by ASP.NET (PageControls lists them); a page
     with a record or table panel (the compositor of Type Record or Table, its Table and PanelType)
     shows the rows of its table in the controls of its fields (its FieldValue compositors with a Field), a
     table the rows its Query's WHERE clauses select in the order of its DataReaderSortBy and
     DataReaderAlwaysSortBy, a table with a Pagination a page of its PageSize rows at a time (moved by the Previous, Next and
     page size buttons), a table with a search (its SearchFilter compositor, a text box) only the
     rows the text typed there finds in its Fields, a table with filters (FieldFilter compositors,
     lists of their Field's values) only the rows holding the value chosen in each, ordered by the
     Field of the sort link (a FieldSort label) clicked, the other way when clicked again, its
     FieldStatistic Sums of a field over the rows shown (Scope CurrentPage) or all the rows it reads
     (AllPages), and its SaveButton adds the record or writes the changes (an edit table's
     AddButton adds an empty row to it); a table's NewButton opens its Add Record page, its
     EditButton the Edit Record page of the row ticked in its Selection check box, its DeleteButton
     deletes the rows ticked and its ExportButton sends the rows it reads as CSV; a record's
     CancelButton and OKButton return to the page the user came from (else the Show Table page).
     A Sign In page
     (its OKButton's PanelType) signs the user of its UserName and Password in against the
     application's user table and returns to the page asked for; a Sign Out page signs the user out. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:gen="urn:galvavik-designer:codegen" exclude-result-prefixes="gen">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="gMode" select="'Page'"/>
  <xsl:param name="gClassType" select="''"/>
  <xsl:param name="gNamespace" select="'Application'"/>
  <xsl:param name="gClassName" select="'Page1'"/>
  <xsl:param name="gBaseClass" select="'System.Web.UI.Page'"/>
  <!-- A table panel's Pagination: the one whose Next moves it. -->
  <xsl:key name="pager" match="Compositor[@Type = 'Pagination']" use="Passthrough[@Name = 'NextPage-Consumers']"/>

  <xsl:template match="/ComponentDefinition">
    <xsl:choose>
      <xsl:when test="$gMode = 'PageControls' or $gMode = 'UserControlControls'">
        <xsl:apply-templates select="Compositor" mode="declare"/>
      </xsl:when>
      <xsl:when test="$gMode = 'IUserControl'">
        <xsl:text>' Generated from </xsl:text><xsl:value-of select="Self/@Name"/><xsl:text>. Changes are lost when it is generated again.&#10;</xsl:text>
        <xsl:text>Namespace </xsl:text><xsl:value-of select="$gNamespace"/><xsl:text>&#10;</xsl:text>
        <xsl:text>    Public Interface I</xsl:text><xsl:value-of select="$gClassName"/><xsl:text>&#10;</xsl:text>
        <xsl:for-each select="Compositor">
          <xsl:text>        ReadOnly Property </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>() As </xsl:text><xsl:value-of select="gen:ControlClass(@Type)"/><xsl:text>&#10;</xsl:text>
        </xsl:for-each>
        <xsl:text>    End Interface&#10;End Namespace&#10;</xsl:text>
      </xsl:when>
      <xsl:otherwise>
        <xsl:text>' Generated from </xsl:text><xsl:value-of select="Self/@Name"/><xsl:text>. Changes are lost when it is generated again.&#10;</xsl:text>
        <xsl:text>Namespace </xsl:text><xsl:value-of select="$gNamespace"/><xsl:text>&#10;</xsl:text>
        <xsl:text>    Partial Public Class </xsl:text><xsl:value-of select="$gClassName"/><xsl:text>&#10;        Inherits </xsl:text><xsl:value-of select="$gBaseClass"/><xsl:text>&#10;</xsl:text>
        <xsl:if test="Self/EventBinding"><xsl:text>        Implements BaseClasses.IEventConsumer, BaseClasses.IEventProducer&#10;</xsl:text></xsl:if>
        <xsl:text>&#10;</xsl:text>
        <xsl:if test="$gMode != 'Page'"><xsl:apply-templates select="Compositor" mode="declare"/></xsl:if>
        <xsl:if test="$gMode = 'Page'"><xsl:apply-templates select="Compositor[@Type = 'Table' or @Type = 'Record'][1] | Compositor[@Type = 'Table' or @Type = 'Record'][position() &gt; 1][@Type = 'Table']" mode="data"/></xsl:if>
        <xsl:if test="$gMode = 'Page'"><xsl:apply-templates select="Compositor[@Name = 'OKButton'][@PanelType = 'Sign In' or @PanelType = 'Sign Out']" mode="signIn"/></xsl:if>
        <xsl:value-of select="gen:EventHookup(Self/EventBinding, Self/@Name, 'VB')"/>
        <xsl:text>    End Class&#10;End Namespace&#10;</xsl:text>
      </xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template match="Compositor" mode="data">
    <xsl:variable name="table" select="gen:TableClass(@Table)"/>
    <xsl:variable name="panel" select="gen:Identifier(@Name)"/>
    <xsl:variable name="record" select="'GalvaVik.Base.Data.PhysicalRecord'"/>
    <!-- The page's first panel has its save button and search, each table panel its Pagination; a table
         panel after it (one added by File > New > Panel) shows its rows, a detail panel (its ParentIdField the
         foreign key to the panel its ParentControlName names) only those of the record the address
         gives, in methods named after it. Each panel
         shows its own fields: those inside it, and the first those inside no other panel. -->
    <xsl:variable name="first" select="not(preceding-sibling::Compositor[@Type = 'Table' or @Type = 'Record'])"/>
    <xsl:variable name="n"><xsl:if test="not($first)"><xsl:value-of select="$panel"/></xsl:if></xsl:variable>
    <xsl:variable name="fields" select="../Compositor[@Field][@Type = 'FieldValue'][@InsideControl = current()/@Name or ($first and not(@InsideControl = ../Compositor[@Type = 'Table' or @Type = 'Record']/@Name))]"/>
    <xsl:variable name="save" select="../Compositor[@Name = 'SaveButton'][$first]"/>
    <!-- The first panel's other buttons the Buttons step adds, named for their action, and the check box in a
         table's rows that chooses the rows Edit and Delete act on. -->
    <xsl:variable name="buttons" select="../Compositor[@Type = 'PushButton'][@Name = 'NewButton' or @Name = 'EditButton' or @Name = 'DeleteButton' or @Name = 'ExportButton' or @Name = 'AddButton' or @Name = 'CancelButton' or @Name = 'OKButton'][$first]"/>
    <xsl:variable name="chosen" select="../Compositor[@Type = 'Selection'][@InsideControl = current()/@Name]/@Name"/>
    <xsl:variable name="pager" select="key('pager', @Name)"/>
    <xsl:variable name="pagers" select="(. | following-sibling::Compositor[@Type = 'Table'])[$first][key('pager', @Name)]"/>
    <!-- A Pagination's controls are named after it where another Pagination has their names (PanelBuilder.AddPaginationCompositors). -->
    <xsl:variable name="p"><xsl:if test="../Compositor[@Name = concat($pager/@Name, 'PreviousPageButton')]"><xsl:value-of select="$pager/@Name"/></xsl:if></xsl:variable>
    <xsl:variable name="search" select="../Compositor[@Type = 'SearchFilter'][Passthrough[@Name = 'SearchArea-Consumers'] = current()/@Name][current()/@Type = 'Table'][$first]"/>
    <!-- Its filters (FieldFilter drop-down lists of a field's values) and sort links (FieldSort labels). -->
    <xsl:variable name="filters" select="../Compositor[@Type = 'FieldFilter'][Passthrough[@Name = 'Consumers'] = current()/@Name][current()/@Type = 'Table'][$first]"/>
    <xsl:variable name="sorts" select="../Compositor[@Type = 'FieldSort'][Passthrough[@Name = 'Consumers'] = current()/@Name][current()/@Type = 'Table'][$first]"/>
    <xsl:variable name="pageSize" select="concat(../Compositor[@PaginationType = 'PageSize'][starts-with(@Name, $p)]/@Name, 'TextBox')"/>
    <xsl:if test="$first">
      <xsl:text>        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)&#10;            MyBase.OnLoad(e)&#10;            If IsPostBack Then Return&#10;</xsl:text>
      <xsl:for-each select="$filters">
        <xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.DataSource = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetValues("</xsl:text><xsl:value-of select="@Field"/><xsl:text>")&#10;</xsl:text>
        <xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.DataBind()&#10;            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.Items.Insert(0, New System.Web.UI.WebControls.ListItem("All", ""))&#10;</xsl:text>
      </xsl:for-each>
      <xsl:for-each select="following-sibling::Compositor[@Type = 'Table']"><xsl:text>            ShowRows</xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>(0)&#10;</xsl:text></xsl:for-each>
    </xsl:if>
    <xsl:choose>
      <xsl:when test="@Type = 'Table'">
        <xsl:choose>
          <xsl:when test="$first"><xsl:text>            ShowRows(0)&#10;        End Sub&#10;&#10;</xsl:text></xsl:when>
          <xsl:otherwise><xsl:text>&#10;</xsl:text></xsl:otherwise>
        </xsl:choose>
        <xsl:text>        ' The rows of the page pageIndex (the first or last where there is none), else all rows.&#10;        Private Sub ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>(ByVal pageIndex As Integer)&#10;</xsl:text>
        <xsl:call-template name="rowsQuery">
          <xsl:with-param name="search" select="$search"/>
          <xsl:with-param name="filters" select="$filters"/>
          <xsl:with-param name="sorts" select="$sorts"/>
        </xsl:call-template>
        <xsl:choose>
          <xsl:when test="$pager">
            <xsl:text>            If IsPostBack AndAlso Not IsValid Then Return&#10;            If Not IsPostBack Then </xsl:text><xsl:value-of select="$pageSize"/><xsl:text>.Text = "</xsl:text><xsl:value-of select="Passthrough[@Name = 'PageSize']"/><xsl:text>"&#10;</xsl:text>
            <xsl:text>            Dim size As Integer = CInt(System.Math.Min(Decimal.Parse(</xsl:text><xsl:value-of select="$pageSize"/><xsl:text>.Text), Integer.MaxValue))&#10;</xsl:text>
            <xsl:text>            Dim pages As Integer = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetPageCount(size</xsl:text><xsl:text>, search, query:=query)&#10;            pageIndex = System.Math.Max(0, System.Math.Min(pageIndex, pages - 1))&#10;</xsl:text>
            <xsl:text>            Dim records As GalvaVik.Base.Data.BaseRecord() = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(pageIndex, size</xsl:text><xsl:text>, search, query:=query)&#10;</xsl:text>
            <xsl:text>            ViewState("PageIndex</xsl:text><xsl:value-of select="$n"/><xsl:text>") = pageIndex&#10;            </xsl:text><xsl:value-of select="../Compositor[@PaginationType = 'CurrentPage'][starts-with(@Name, $p)]/@Name"/><xsl:text>Label.Text = (pageIndex + 1).ToString()&#10;</xsl:text>
            <xsl:text>            </xsl:text><xsl:value-of select="../Compositor[@PaginationType = 'TotalPages'][starts-with(@Name, $p)]/@Name"/><xsl:text>Label.Text = pages.ToString()&#10;</xsl:text>
          </xsl:when>
          <xsl:when test="Passthrough[@Name = 'ParentIdField']"><xsl:text>            Dim records As GalvaVik.Base.Data.BaseRecord() = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecordsByForeignKey("</xsl:text><xsl:value-of select="Passthrough[@Name = 'ParentIdField']"/><xsl:text>", Request.QueryString(</xsl:text><xsl:value-of select="gen:TableClass(../Compositor[@Name = current()/Passthrough[@Name = 'ParentControlName']]/@Table)"/><xsl:text>.Instance.PrimaryKeyColumn().Name))&#10;</xsl:text></xsl:when>
          <xsl:otherwise><xsl:text>            Dim records As GalvaVik.Base.Data.BaseRecord() = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(</xsl:text><xsl:text>search, query:=query)&#10;</xsl:text></xsl:otherwise>
        </xsl:choose>
        <xsl:text>            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataSource = records&#10;            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataBind()&#10;</xsl:text>
        <xsl:text>            Dim keys(records.Length - 1) As String&#10;            For i As Integer = 0 To records.Length - 1&#10;</xsl:text>
        <xsl:text>                ShowValues</xsl:text><xsl:value-of select="$n"/><xsl:text>(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items(i), CType(records(i), </xsl:text><xsl:value-of select="$record"/><xsl:text>))&#10;</xsl:text>
        <xsl:text>                keys(i) = CType(records(i), </xsl:text><xsl:value-of select="$record"/><xsl:text>).GetID().ToString()&#10;            Next&#10;            ViewState("Keys") = keys&#10;</xsl:text>
        <xsl:for-each select="../Compositor[@Type = 'FieldStatistic'][@FieldStatisticFunction = 'Sum'][@InsideControl = current()/@Name]">
          <xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.Text = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetSum(</xsl:text>
          <xsl:choose>
            <xsl:when test="$pager and @FieldStatisticScope = 'AllPages'"><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(</xsl:text><xsl:text>search, query:=query)</xsl:text></xsl:when>
            <xsl:otherwise><xsl:text>records</xsl:text></xsl:otherwise>
          </xsl:choose>
          <xsl:text>, GetColumn</xsl:text><xsl:value-of select="$n"/><xsl:text>("</xsl:text><xsl:value-of select="Passthrough[@Name = 'Field']"/><xsl:text>")).ToString()&#10;</xsl:text>
        </xsl:for-each>
      </xsl:when>
      <xsl:when test="not(starts-with(@PanelType, 'Add'))">
        <xsl:text>            Dim key As String = Request.QueryString(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.PrimaryKeyColumn().Name)&#10;</xsl:text>
        <xsl:text>            If key Is Nothing Then Return&#10;</xsl:text>
        <xsl:text>            Dim record As </xsl:text><xsl:value-of select="$record"/><xsl:text> = CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecord(key, False), </xsl:text><xsl:value-of select="$record"/><xsl:text>)&#10;</xsl:text>
        <xsl:text>            If record IsNot Nothing Then ShowValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>, record)&#10;</xsl:text>
      </xsl:when>
    </xsl:choose>
    <xsl:text>        End Sub&#10;&#10;</xsl:text>
    <xsl:if test="$save or $pagers or $search or $filters or $sorts or $buttons">
      <xsl:text>        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)&#10;            MyBase.OnInit(e)&#10;</xsl:text>
      <xsl:if test="$save"><xsl:text>            AddHandler SaveButton.Click, AddressOf SaveButton_Click&#10;</xsl:text></xsl:if>
      <xsl:for-each select="$buttons"><xsl:text>            AddHandler </xsl:text><xsl:value-of select="@Name"/><xsl:text>.Click, AddressOf </xsl:text><xsl:value-of select="@Name"/><xsl:text>_Click&#10;</xsl:text></xsl:for-each>
      <xsl:if test="$buttons[@Name = 'CancelButton' or @Name = 'OKButton']"><xsl:text>            AddHandler Load, Sub(sender, args)&#10;                                 If Not IsPostBack AndAlso Request.UrlReferrer IsNot Nothing Then ViewState("Back") = Request.UrlReferrer.AbsoluteUri&#10;                             End Sub&#10;</xsl:text></xsl:if>
      <xsl:apply-templates select="$pagers" mode="pager"/>
      <xsl:if test="$search"><xsl:text>            AddHandler </xsl:text><xsl:value-of select="gen:Identifier($search/@Name)"/><xsl:text>.TextChanged, Sub(sender, args)&#10;                                                    Validate()&#10;                                                    ShowRows(0)&#10;                                                End Sub&#10;</xsl:text></xsl:if>
      <xsl:for-each select="$filters"><xsl:text>            AddHandler </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.SelectedIndexChanged, Sub(sender, args)&#10;                                                    Validate()&#10;                                                    ShowRows(0)&#10;                                                End Sub&#10;</xsl:text></xsl:for-each>
      <xsl:for-each select="$sorts"><xsl:text>            AddHandler </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.Click, Sub(sender, args) SortRows("</xsl:text><xsl:value-of select="@Field"/><xsl:text>")&#10;</xsl:text></xsl:for-each>
      <xsl:text>        End Sub&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:if test="$sorts">
      <xsl:text>        ' The rows ordered by the field, from its lowest value, or from its highest where they are so ordered already.&#10;        Private Sub SortRows(ByVal field As String)&#10;</xsl:text>
      <xsl:text>            ViewState("Descending") = CStr(ViewState("SortField")) = field AndAlso Not CBool(ViewState("Descending"))&#10;            ViewState("SortField") = field&#10;            Validate()&#10;            ShowRows(0)&#10;        End Sub&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:if test="$save">
      <xsl:text>        Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)&#10;</xsl:text>
      <xsl:choose>
        <xsl:when test="@Type = 'Table'">
          <xsl:text>            Dim keys As String() = CType(ViewState("Keys"), String())&#10;            For i As Integer = 0 To </xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items.Count - 1&#10;</xsl:text>
          <xsl:text>                Dim record As </xsl:text><xsl:value-of select="$record"/><xsl:text> = If(keys(i) = "", CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.CreateRecord(), </xsl:text><xsl:value-of select="$record"/><xsl:text>), CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecord(keys(i), True), </xsl:text><xsl:value-of select="$record"/><xsl:text>))&#10;</xsl:text>
          <xsl:text>                ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items(i), record)&#10;                If Not record.IsCreated Then record.Create()&#10;                keys(i) = record.GetID().ToString()&#10;                ShowValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items(i), record)&#10;            Next&#10;            ViewState("Keys") = keys&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="starts-with(@PanelType, 'Add')">
          <xsl:text>            Dim record As </xsl:text><xsl:value-of select="$record"/><xsl:text> = CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.CreateRecord(), </xsl:text><xsl:value-of select="$record"/><xsl:text>)&#10;</xsl:text>
          <xsl:text>            ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>, record)&#10;            record.Create()&#10;</xsl:text>
        </xsl:when>
        <xsl:otherwise>
          <xsl:text>            ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>, CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecord(Request.QueryString(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.PrimaryKeyColumn().Name), True), </xsl:text><xsl:value-of select="$record"/><xsl:text>))&#10;</xsl:text>
        </xsl:otherwise>
      </xsl:choose>
      <xsl:text>        End Sub&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:if test="$save or $buttons[@Name = 'AddButton']">
      <xsl:text>        Private Sub ReadValues(ByVal container As System.Web.UI.Control, ByVal record As </xsl:text><xsl:value-of select="$record"/><xsl:text>)&#10;</xsl:text>
      <xsl:for-each select="$fields">
        <xsl:text>            ReadValue(container, "</xsl:text><xsl:value-of select="@Name"/><xsl:text>", record, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>")&#10;</xsl:text>
      </xsl:for-each>
      <xsl:text>        End Sub&#10;&#10;</xsl:text>
      <xsl:text>        ' A value changed in its box is set on the record (written at once to a record read from the table).&#10;</xsl:text>
      <xsl:text>        Private Shared Sub ReadValue(ByVal container As System.Web.UI.Control, ByVal controlId As String, ByVal record As </xsl:text><xsl:value-of select="$record"/><xsl:text>, ByVal field As String)&#10;</xsl:text>
      <xsl:text>            Dim column As GalvaVik.Base.Data.BaseColumn = GetColumn(field)&#10;</xsl:text>
      <xsl:text>            Dim text As String = CType(container.FindControl(controlId), System.Web.UI.ITextControl).Text&#10;</xsl:text>
      <xsl:text>            If text &lt;&gt; record.GetValue(column).ToString() Then record.SetString(text, column)&#10;        End Sub&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:variable name="for" select="@Table"/>
    <xsl:variable name="rows" select="."/>
    <xsl:variable name="folder" select="concat('&quot;../', @Table, '/')"/>
    <xsl:for-each select="$buttons">
      <xsl:text>        Private Sub </xsl:text><xsl:value-of select="@Name"/><xsl:text>_Click(ByVal sender As Object, ByVal e As System.EventArgs)&#10;</xsl:text>
      <xsl:if test="@Name = 'EditButton' or @Name = 'DeleteButton'">
        <xsl:text>            Dim keys As String() = CType(ViewState("Keys"), String())&#10;            For i As Integer = 0 To </xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items.Count - 1&#10;</xsl:text>
        <xsl:text>                If Not CType(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items(i).FindControl("</xsl:text><xsl:value-of select="$chosen"/><xsl:text>"), System.Web.UI.WebControls.CheckBox).Checked Then Continue For&#10;</xsl:text>
      </xsl:if>
      <xsl:choose>
        <xsl:when test="@Name = 'NewButton'"><xsl:text>            Response.Redirect(</xsl:text><xsl:value-of select="concat($folder, 'Add', $for, 'Record.aspx&quot;')"/><xsl:text>)&#10;</xsl:text></xsl:when>
        <xsl:when test="@Name = 'EditButton'">
          <xsl:text>                Response.Redirect(</xsl:text><xsl:value-of select="concat($folder, 'Edit', $for, 'Record.aspx?&quot;')"/><xsl:text> &amp; </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.PrimaryKeyColumn().Name &amp; "=" &amp; Server.UrlEncode(keys(i)))&#10;            Next&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="@Name = 'DeleteButton'">
          <xsl:text>                </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.DeleteRecord(keys(i))&#10;            Next&#10;            ShowRows(CInt(ViewState("PageIndex")))&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="@Name = 'ExportButton'">
          <xsl:text>            Response.ContentType = "text/csv"&#10;            Response.AddHeader("Content-Disposition", "attachment; filename=</xsl:text><xsl:value-of select="$for"/><xsl:text>.csv")&#10;</xsl:text>
          <xsl:text>            Response.Write("</xsl:text><xsl:for-each select="$fields"><xsl:if test="position() &gt; 1">,</xsl:if><xsl:value-of select="@Field"/></xsl:for-each><xsl:text>" &amp; Microsoft.VisualBasic.vbCrLf)&#10;</xsl:text>
          <xsl:for-each select="$rows">
            <xsl:call-template name="rowsQuery">
              <xsl:with-param name="search" select="$search"/>
              <xsl:with-param name="filters" select="$filters"/>
              <xsl:with-param name="sorts" select="$sorts"/>
            </xsl:call-template>
          </xsl:for-each>
          <xsl:text>            For Each record As </xsl:text><xsl:value-of select="$record"/><xsl:text> In </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(</xsl:text><xsl:text>search, query:=query)&#10;                Response.Write(String.Join(",", New String() {</xsl:text>
          <xsl:for-each select="$fields"><xsl:if test="position() &gt; 1">, </xsl:if><xsl:text>CsvValue(record, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>")</xsl:text></xsl:for-each>
          <xsl:text>}) &amp; Microsoft.VisualBasic.vbCrLf)&#10;            Next&#10;            Response.End()&#10;        End Sub&#10;&#10;</xsl:text>
          <xsl:text>        ' The text of the field's value as a CSV field: in quotes where it holds a comma, quote or line break.&#10;</xsl:text>
          <xsl:text>        Private Shared Function CsvValue(ByVal record As </xsl:text><xsl:value-of select="$record"/><xsl:text>, ByVal field As String) As String&#10;</xsl:text>
          <xsl:text>            Dim text As String = record.GetValue(GetColumn(field)).ToString()&#10;</xsl:text>
          <xsl:text>            If text.IndexOfAny(("," &amp; """" &amp; Microsoft.VisualBasic.vbCrLf).ToCharArray()) &lt; 0 Then Return text&#10;</xsl:text>
          <xsl:text>            Return """" &amp; text.Replace("""", """""") &amp; """"&#10;        End Function&#10;&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="@Name = 'AddButton'">
          <xsl:text>            ' The rows shown, as they are typed in, and an empty one after them, which Save adds.&#10;</xsl:text>
          <xsl:text>            Dim keys As New System.Collections.Generic.List(Of String)(CType(ViewState("Keys"), String()))&#10;            keys.Add("")&#10;</xsl:text>
          <xsl:text>            Dim records As New System.Collections.Generic.List(Of </xsl:text><xsl:value-of select="$record"/><xsl:text>)&#10;            For Each key As String In keys&#10;</xsl:text>
          <xsl:text>                records.Add(CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.CreateRecord(), </xsl:text><xsl:value-of select="$record"/><xsl:text>))&#10;            Next&#10;</xsl:text>
          <xsl:text>            For i As Integer = 0 To </xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items.Count - 1&#10;                ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items(i), records(i))&#10;            Next&#10;</xsl:text>
          <xsl:text>            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataSource = records&#10;            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataBind()&#10;</xsl:text>
          <xsl:text>            For i As Integer = 0 To records.Count - 1&#10;                ShowValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items(i), records(i))&#10;            Next&#10;            ViewState("Keys") = keys.ToArray()&#10;</xsl:text>
        </xsl:when>
        <xsl:otherwise><xsl:text>            Response.Redirect(If(CStr(ViewState("Back")), </xsl:text><xsl:value-of select="concat($folder, 'Show', $for, 'Table.aspx&quot;')"/><xsl:text>))&#10;</xsl:text></xsl:otherwise>
      </xsl:choose>
      <xsl:if test="@Name != 'ExportButton'"><xsl:text>        End Sub&#10;&#10;</xsl:text></xsl:if>
    </xsl:for-each>
    <xsl:text>        Private Sub ShowValues</xsl:text><xsl:value-of select="$n"/><xsl:text>(ByVal container As System.Web.UI.Control, ByVal record As </xsl:text><xsl:value-of select="$record"/><xsl:text>)&#10;</xsl:text>
    <xsl:for-each select="$fields">
      <xsl:text>            ShowValue</xsl:text><xsl:value-of select="$n"/><xsl:text>(container, "</xsl:text><xsl:value-of select="@Name"/><xsl:text>", record, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>")&#10;</xsl:text>
    </xsl:for-each>
    <xsl:text>        End Sub&#10;&#10;</xsl:text>
    <xsl:text>        Private Shared Sub ShowValue</xsl:text><xsl:value-of select="$n"/><xsl:text>(ByVal container As System.Web.UI.Control, ByVal controlId As String, ByVal record As </xsl:text><xsl:value-of select="$record"/><xsl:text>, ByVal field As String)&#10;</xsl:text>
    <xsl:text>            CType(container.FindControl(controlId), System.Web.UI.ITextControl).Text = record.GetValue(GetColumn</xsl:text><xsl:value-of select="$n"/><xsl:text>(field)).ToString()&#10;        End Sub&#10;&#10;</xsl:text>
    <xsl:text>        Private Shared Function GetColumn</xsl:text><xsl:value-of select="$n"/><xsl:text>(ByVal field As String) As GalvaVik.Base.Data.BaseColumn&#10;</xsl:text>
    <xsl:text>            Return CType(</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.TableDefinition.ColumnList.GetByAnyName(field), GalvaVik.Base.Data.BaseColumn)&#10;        End Function&#10;</xsl:text>
  </xsl:template>

  <!-- The search (the text of its search box, else an empty text that finds every row; the value chosen in each
       filter; the sort link clicked) and the query (its WHERE clauses and sort orders) with which the table panel
       reads its rows. -->
  <xsl:template name="rowsQuery">
    <xsl:param name="search"/>
    <xsl:param name="filters"/>
    <xsl:param name="sorts"/>
    <xsl:if test="$search"><xsl:text>            Dim search As New GalvaVik.Base.Data.SearchFilter(</xsl:text><xsl:value-of select="gen:Identifier($search/@Name)"/><xsl:text>.Text, "</xsl:text><xsl:value-of select="$search/Passthrough[@Name = 'Fields']"/><xsl:text>", "</xsl:text><xsl:value-of select="$search/Passthrough[@Name = 'FilterOperator']"/><xsl:text>", Boolean.Parse("</xsl:text><xsl:value-of select="$search/Passthrough[@Name = 'CaseSensitive']"/><xsl:text>"))&#10;</xsl:text></xsl:if>
    <xsl:text>            Dim query As New GalvaVik.Base.Data.TableQuery("</xsl:text><xsl:value-of select="Passthrough[@Name = 'DataReaderSortBy']"/><xsl:text>", "</xsl:text><xsl:value-of select="Passthrough[@Name = 'DataReaderAlwaysSortBy']"/><xsl:text>")&#10;</xsl:text>
    <xsl:for-each select="Query/WhereClause">
      <xsl:text>            query.Add</xsl:text><xsl:if test="Operand/Type = 'FieldReference'"><xsl:text>Field</xsl:text></xsl:if><xsl:text>("</xsl:text><xsl:value-of select="Field"/><xsl:text>", "</xsl:text><xsl:value-of select="Operator"/><xsl:text>", </xsl:text>
      <xsl:choose>
        <xsl:when test="not(Operand)"><xsl:text>Nothing</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'QueryString'"><xsl:text>Request.QueryString("</xsl:text><xsl:value-of select="gen:Quoted(Operand/Value)"/><xsl:text>")</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'LoggedInUserID'"><xsl:text>BaseClasses.Web.UI.WebControls.SignedInUser.UserId()</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'CustomFunction'"><xsl:value-of select="Operand/Value"/><xsl:text>()</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'BuiltInFunction'"><xsl:value-of select="Operand/Value"/></xsl:when>
        <xsl:otherwise><xsl:text>"</xsl:text><xsl:value-of select="gen:Quoted(Operand/Value)"/><xsl:text>"</xsl:text></xsl:otherwise>
      </xsl:choose>
      <xsl:text>)&#10;</xsl:text>
    </xsl:for-each>
    <xsl:if test="not($search)"><xsl:text>            Dim search As New GalvaVik.Base.Data.SearchFilter("", "", "Equals", False)&#10;</xsl:text></xsl:if>
    <xsl:for-each select="$filters"><xsl:text>            search = New GalvaVik.Base.Data.SearchFilter(</xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.SelectedValue, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>", "Equals", True, search)&#10;</xsl:text></xsl:for-each>
    <xsl:if test="$sorts"><xsl:text>            search.SortField = CStr(ViewState("SortField"))&#10;            search.Descending = CBool(ViewState("Descending"))&#10;</xsl:text></xsl:if>
  </xsl:template>

  <!-- The Previous and Next buttons of a table panel's Pagination move its rows a page, its page size button to the first. -->
  <xsl:template match="Compositor" mode="pager">
    <xsl:variable name="n"><xsl:if test="preceding-sibling::Compositor[@Type = 'Table' or @Type = 'Record']"><xsl:value-of select="gen:Identifier(@Name)"/></xsl:if></xsl:variable>
    <xsl:variable name="pager" select="key('pager', @Name)/@Name"/>
    <xsl:variable name="p"><xsl:if test="../Compositor[@Name = concat($pager, 'PreviousPageButton')]"><xsl:value-of select="$pager"/></xsl:if></xsl:variable>
    <xsl:text>            AddHandler </xsl:text><xsl:value-of select="$p"/><xsl:text>PreviousPageButton.Click, Sub(sender, args) ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>(CInt(ViewState("PageIndex</xsl:text><xsl:value-of select="$n"/><xsl:text>")) - 1)&#10;</xsl:text>
    <xsl:text>            AddHandler </xsl:text><xsl:value-of select="$p"/><xsl:text>NextPageButton.Click, Sub(sender, args) ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>(CInt(ViewState("PageIndex</xsl:text><xsl:value-of select="$n"/><xsl:text>")) + 1)&#10;</xsl:text>
    <xsl:text>            AddHandler </xsl:text><xsl:value-of select="$p"/><xsl:text>PageSizeButton.Click, Sub(sender, args) ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>(0)&#10;</xsl:text>
  </xsl:template>

  <xsl:template match="Compositor" mode="signIn">
    <xsl:variable name="user" select="'BaseClasses.Web.UI.WebControls.SignedInUser'"/>
    <xsl:variable name="roles" select="gen:RolesTableClass()"/>
    <xsl:variable name="cancel" select="../Compositor[@Name = 'CancelButton']"/>
    <xsl:text>        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)&#10;            MyBase.OnInit(e)&#10;            AddHandler OKButton.Click, AddressOf OKButton_Click&#10;</xsl:text>
    <xsl:if test="$cancel"><xsl:text>            AddHandler CancelButton.Click, AddressOf CancelButton_Click&#10;</xsl:text></xsl:if>
    <xsl:text>        End Sub&#10;&#10;</xsl:text>
    <xsl:choose>
      <xsl:when test="@PanelType = 'Sign In'">
        <xsl:text>        ' The user name and password are checked against the user table; a user signed in returns to the page asked for.&#10;</xsl:text>
        <xsl:text>        Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)&#10;</xsl:text>
        <xsl:text>            If </xsl:text><xsl:value-of select="$user"/><xsl:text>.SignIn(UserName.Text, Password.Text, </xsl:text>
        <xsl:choose>
          <xsl:when test="$roles != ''"><xsl:value-of select="$roles"/><xsl:text>.Instance</xsl:text></xsl:when>
          <xsl:otherwise><xsl:text>Nothing</xsl:text></xsl:otherwise>
        </xsl:choose>
        <xsl:text>) Then&#10;                </xsl:text><xsl:value-of select="$user"/><xsl:text>.ReturnToPage()&#10;</xsl:text>
        <xsl:if test="../Compositor[@Name = 'SignInMessage']"><xsl:text>            Else&#10;                SignInMessage.Text = "The user name or password is not correct."&#10;</xsl:text></xsl:if>
        <xsl:text>            End If&#10;        End Sub&#10;</xsl:text>
      </xsl:when>
      <xsl:otherwise>
        <xsl:text>        ' The user is signed out when the page opens.&#10;</xsl:text>
        <xsl:text>        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)&#10;            MyBase.OnLoad(e)&#10;            If Not IsPostBack Then </xsl:text><xsl:value-of select="$user"/><xsl:text>.SignOut()&#10;        End Sub&#10;&#10;</xsl:text>
        <xsl:text>        Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)&#10;            </xsl:text><xsl:value-of select="$user"/><xsl:text>.ReturnToPage()&#10;        End Sub&#10;</xsl:text>
      </xsl:otherwise>
    </xsl:choose>
    <xsl:if test="$cancel">
      <xsl:text>&#10;        Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)&#10;            </xsl:text><xsl:value-of select="$user"/><xsl:text>.ReturnToPage()&#10;        End Sub&#10;</xsl:text>
    </xsl:if>
  </xsl:template>

  <xsl:template match="Compositor" mode="declare">
    <xsl:text>        Protected WithEvents </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text> As </xsl:text><xsl:value-of select="gen:ControlClass(@Type)"/><xsl:text>&#10;</xsl:text>
  </xsl:template>
</xsl:stylesheet>
