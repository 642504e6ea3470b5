<?xml version="1.0" encoding="utf-8"?>
<!-- C# code of a page or user control, from its component definition.
     gMode: Page, PageControls, UserControl, UserControlControls or IUserControl;
     gClassType: "base" or "safe" limits the control declarations to that class.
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
        <xsl:text>// Generated from </xsl:text><xsl:value-of select="Self/@Name"/><xsl:text>. Changes are lost when it is generated again.&#10;</xsl:text>
        <xsl:text>namespace </xsl:text><xsl:value-of select="$gNamespace"/><xsl:text>&#10;{&#10;</xsl:text>
        <xsl:text>    public interface I</xsl:text><xsl:value-of select="$gClassName"/><xsl:text>&#10;    {&#10;</xsl:text>
        <xsl:for-each select="Compositor">
          <xsl:text>        </xsl:text><xsl:value-of select="gen:ControlClass(@Type)"/><xsl:text> </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text> { get; }&#10;</xsl:text>
        </xsl:for-each>
        <xsl:text>    }&#10;}&#10;</xsl:text>
      </xsl:when>
      <xsl:otherwise>
        <xsl:text>// Generated from </xsl:text><xsl:value-of select="Self/@Name"/><xsl:text>. Changes are lost when it is generated again.&#10;</xsl:text>
        <xsl:text>using System;&#10;&#10;namespace </xsl:text><xsl:value-of select="$gNamespace"/><xsl:text>&#10;{&#10;</xsl:text>
        <xsl:text>    public partial class </xsl:text><xsl:value-of select="$gClassName"/><xsl:text> : </xsl:text><xsl:value-of select="$gBaseClass"/>
        <xsl:if test="Self/EventBinding"><xsl:text>, BaseClasses.IEventConsumer, BaseClasses.IEventProducer</xsl:text></xsl:if>
        <xsl:text>&#10;    {&#10;</xsl:text>
        <xsl:if test="$gMode != 'Page'"><xsl:apply-templates select="Compositor" mode="declare"/></xsl:if>
        <xsl:if test="$gMode = 'Page'"><xsl:apply-templates select="Compositor[@Type = 'Table' or @Type = 'Record'][1] | Compositor[@Type = 'Table' or @Type = 'Record'][position() &gt; 1][@Type = 'Table']" mode="data"/></xsl:if>
        <xsl:if test="$gMode = 'Page'"><xsl:apply-templates select="Compositor[@Name = 'OKButton'][@PanelType = 'Sign In' or @PanelType = 'Sign Out']" mode="signIn"/></xsl:if>
        <xsl:if test="Self/EventBinding">
          <xsl:text>&#10;        public </xsl:text><xsl:value-of select="$gClassName"/><xsl:text>()&#10;        {&#10;            this.Init += new System.EventHandler(this.Me_Init);&#10;        }&#10;</xsl:text>
        </xsl:if>
        <xsl:value-of select="gen:EventHookup(Self/EventBinding, Self/@Name, 'CSharp')"/>
        <xsl:text>    }&#10;}&#10;</xsl:text>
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
      <xsl:text>        protected override void OnLoad(EventArgs e)&#10;        {&#10;            base.OnLoad(e);&#10;            if (IsPostBack) return;&#10;</xsl:text>
      <xsl:for-each select="$filters">
        <xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.DataSource = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetValues("</xsl:text><xsl:value-of select="@Field"/><xsl:text>");&#10;</xsl:text>
        <xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.DataBind();&#10;            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.Items.Insert(0, new System.Web.UI.WebControls.ListItem("All", ""));&#10;</xsl:text>
      </xsl:for-each>
      <xsl:for-each select="following-sibling::Compositor[@Type = 'Table']"><xsl:text>            ShowRows</xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>(0);&#10;</xsl:text></xsl:for-each>
    </xsl:if>
    <xsl:choose>
      <xsl:when test="@Type = 'Table'">
        <xsl:choose>
          <xsl:when test="$first"><xsl:text>            ShowRows(0);&#10;        }&#10;&#10;</xsl:text></xsl:when>
          <xsl:otherwise><xsl:text>&#10;</xsl:text></xsl:otherwise>
        </xsl:choose>
        <xsl:text>        // The rows of the page pageIndex (the first or last where there is none), else all rows.&#10;        private void ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>(int pageIndex)&#10;        {&#10;</xsl:text>
        <xsl:call-template name="rowsQuery">
          <xsl:with-param name="search" select="$search"/>
          <xsl:with-param name="filters" select="$filters"/>
          <xsl:with-param name="sorts" select="$sorts"/>
        </xsl:call-template>
        <xsl:choose>
          <xsl:when test="$pager">
            <xsl:text>            if (IsPostBack &amp;&amp; !IsValid) return;&#10;            if (!IsPostBack) </xsl:text><xsl:value-of select="$pageSize"/><xsl:text>.Text = "</xsl:text><xsl:value-of select="Passthrough[@Name = 'PageSize']"/><xsl:text>";&#10;</xsl:text>
            <xsl:text>            int size = (int)Math.Min(decimal.Parse(</xsl:text><xsl:value-of select="$pageSize"/><xsl:text>.Text), int.MaxValue);&#10;</xsl:text>
            <xsl:text>            int pages = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetPageCount(size</xsl:text><xsl:text>, search, query: query);&#10;            pageIndex = Math.Max(0, Math.Min(pageIndex, pages - 1));&#10;</xsl:text>
            <xsl:text>            GalvaVik.Base.Data.BaseRecord[] records = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(pageIndex, size</xsl:text><xsl:text>, search, query: query);&#10;</xsl:text>
            <xsl:text>            ViewState["PageIndex</xsl:text><xsl:value-of select="$n"/><xsl:text>"] = pageIndex;&#10;            </xsl:text><xsl:value-of select="../Compositor[@PaginationType = 'CurrentPage'][starts-with(@Name, $p)]/@Name"/><xsl:text>Label.Text = (pageIndex + 1).ToString();&#10;</xsl:text>
            <xsl:text>            </xsl:text><xsl:value-of select="../Compositor[@PaginationType = 'TotalPages'][starts-with(@Name, $p)]/@Name"/><xsl:text>Label.Text = pages.ToString();&#10;</xsl:text>
          </xsl:when>
          <xsl:when test="Passthrough[@Name = 'ParentIdField']"><xsl:text>            GalvaVik.Base.Data.BaseRecord[] records = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecordsByForeignKey("</xsl:text><xsl:value-of select="Passthrough[@Name = 'ParentIdField']"/><xsl:text>", Request.QueryString[</xsl:text><xsl:value-of select="gen:TableClass(../Compositor[@Name = current()/Passthrough[@Name = 'ParentControlName']]/@Table)"/><xsl:text>.Instance.PrimaryKeyColumn().Name]);&#10;</xsl:text></xsl:when>
          <xsl:otherwise><xsl:text>            GalvaVik.Base.Data.BaseRecord[] records = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(</xsl:text><xsl:text>search, query: query);&#10;</xsl:text></xsl:otherwise>
        </xsl:choose>
        <xsl:text>            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataSource = records;&#10;            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataBind();&#10;</xsl:text>
        <xsl:text>            string[] keys = new string[records.Length];&#10;            for (int i = 0; i &lt; records.Length; i++)&#10;            {&#10;</xsl:text>
        <xsl:text>                ShowValues</xsl:text><xsl:value-of select="$n"/><xsl:text>(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items[i], (</xsl:text><xsl:value-of select="$record"/><xsl:text>)records[i]);&#10;</xsl:text>
        <xsl:text>                keys[i] = ((</xsl:text><xsl:value-of select="$record"/><xsl:text>)records[i]).GetID().ToString();&#10;            }&#10;            ViewState["Keys"] = keys;&#10;</xsl:text>
        <xsl:for-each select="../Compositor[@Type = 'FieldStatistic'][@FieldStatisticFunction = 'Sum'][@InsideControl = current()/@Name]">
          <xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.Text = </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetSum(</xsl:text>
          <xsl:choose>
            <xsl:when test="$pager and @FieldStatisticScope = 'AllPages'"><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(</xsl:text><xsl:text>search, query: query)</xsl:text></xsl:when>
            <xsl:otherwise><xsl:text>records</xsl:text></xsl:otherwise>
          </xsl:choose>
          <xsl:text>, Column</xsl:text><xsl:value-of select="$n"/><xsl:text>("</xsl:text><xsl:value-of select="Passthrough[@Name = 'Field']"/><xsl:text>")).ToString();&#10;</xsl:text>
        </xsl:for-each>
      </xsl:when>
      <xsl:when test="not(starts-with(@PanelType, 'Add'))">
        <xsl:text>            string key = Request.QueryString[</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.PrimaryKeyColumn().Name];&#10;</xsl:text>
        <xsl:text>            </xsl:text><xsl:value-of select="$record"/><xsl:text> record = key == null ? null : (</xsl:text><xsl:value-of select="$record"/><xsl:text>)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecord(key, false);&#10;</xsl:text>
        <xsl:text>            if (record != null) ShowValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>, record);&#10;</xsl:text>
      </xsl:when>
    </xsl:choose>
    <xsl:text>        }&#10;&#10;</xsl:text>
    <xsl:if test="$save or $pagers or $search or $filters or $sorts or $buttons">
      <xsl:text>        protected override void OnInit(EventArgs e)&#10;        {&#10;            base.OnInit(e);&#10;</xsl:text>
      <xsl:if test="$save"><xsl:text>            SaveButton.Click += new EventHandler(SaveButton_Click);&#10;</xsl:text></xsl:if>
      <xsl:for-each select="$buttons"><xsl:text>            </xsl:text><xsl:value-of select="@Name"/><xsl:text>.Click += new EventHandler(</xsl:text><xsl:value-of select="@Name"/><xsl:text>_Click);&#10;</xsl:text></xsl:for-each>
      <xsl:if test="$buttons[@Name = 'CancelButton' or @Name = 'OKButton']"><xsl:text>            Load += (sender, args) => { if (!IsPostBack &amp;&amp; Request.UrlReferrer != null) ViewState["Back"] = Request.UrlReferrer.AbsoluteUri; };&#10;</xsl:text></xsl:if>
      <xsl:apply-templates select="$pagers" mode="pager"/>
      <xsl:if test="$search"><xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier($search/@Name)"/><xsl:text>.TextChanged += (sender, args) => { Validate(); ShowRows(0); };&#10;</xsl:text></xsl:if>
      <xsl:for-each select="$filters"><xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.SelectedIndexChanged += (sender, args) => { Validate(); ShowRows(0); };&#10;</xsl:text></xsl:for-each>
      <xsl:for-each select="$sorts"><xsl:text>            </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.Click += (sender, args) => SortRows("</xsl:text><xsl:value-of select="@Field"/><xsl:text>");&#10;</xsl:text></xsl:for-each>
      <xsl:text>        }&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:if test="$sorts">
      <xsl:text>        // The rows ordered by the field, from its lowest value, or from its highest where they are so ordered already.&#10;        private void SortRows(string field)&#10;        {&#10;</xsl:text>
      <xsl:text>            ViewState["Descending"] = (string)ViewState["SortField"] == field &amp;&amp; !Equals(ViewState["Descending"], true);&#10;            ViewState["SortField"] = field;&#10;            Validate();&#10;            ShowRows(0);&#10;        }&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:if test="$save">
      <xsl:text>        private void SaveButton_Click(object sender, EventArgs e)&#10;        {&#10;</xsl:text>
      <xsl:choose>
        <xsl:when test="@Type = 'Table'">
          <xsl:text>            string[] keys = (string[])ViewState["Keys"];&#10;            for (int i = 0; i &lt; </xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items.Count; i++)&#10;</xsl:text>
          <xsl:text>            {&#10;                </xsl:text><xsl:value-of select="$record"/><xsl:text> record = keys[i] == "" ? (</xsl:text><xsl:value-of select="$record"/><xsl:text>)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.CreateRecord() : (</xsl:text><xsl:value-of select="$record"/><xsl:text>)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecord(keys[i], true);&#10;</xsl:text>
          <xsl:text>                ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items[i], record);&#10;                if (!record.IsCreated) record.Create();&#10;                keys[i] = record.GetID().ToString();&#10;                ShowValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items[i], record);&#10;            }&#10;            ViewState["Keys"] = keys;&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="starts-with(@PanelType, 'Add')">
          <xsl:text>            </xsl:text><xsl:value-of select="$record"/><xsl:text> record = (</xsl:text><xsl:value-of select="$record"/><xsl:text>)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.CreateRecord();&#10;</xsl:text>
          <xsl:text>            ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>, record);&#10;            record.Create();&#10;</xsl:text>
        </xsl:when>
        <xsl:otherwise>
          <xsl:text>            ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>, (</xsl:text><xsl:value-of select="$record"/><xsl:text>)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecord(Request.QueryString[</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.PrimaryKeyColumn().Name], true));&#10;</xsl:text>
        </xsl:otherwise>
      </xsl:choose>
      <xsl:text>        }&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:if test="$save or $buttons[@Name = 'AddButton']">
      <xsl:text>        private void ReadValues(System.Web.UI.Control container, </xsl:text><xsl:value-of select="$record"/><xsl:text> record)&#10;        {&#10;</xsl:text>
      <xsl:for-each select="$fields">
        <xsl:text>            ReadValue(container, "</xsl:text><xsl:value-of select="@Name"/><xsl:text>", record, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>");&#10;</xsl:text>
      </xsl:for-each>
      <xsl:text>        }&#10;&#10;</xsl:text>
      <xsl:text>        // A value changed in its box is set on the record (written at once to a record read from the table).&#10;</xsl:text>
      <xsl:text>        private static void ReadValue(System.Web.UI.Control container, string controlId, </xsl:text><xsl:value-of select="$record"/><xsl:text> record, string field)&#10;        {&#10;</xsl:text>
      <xsl:text>            GalvaVik.Base.Data.BaseColumn column = Column(field);&#10;</xsl:text>
      <xsl:text>            string text = ((System.Web.UI.ITextControl)container.FindControl(controlId)).Text;&#10;</xsl:text>
      <xsl:text>            if (text != record.GetValue(column).ToString()) record.SetString(text, column);&#10;        }&#10;&#10;</xsl:text>
    </xsl:if>
    <xsl:variable name="for" select="@Table"/>
    <xsl:variable name="rows" select="."/>
    <xsl:variable name="folder" select="concat('&quot;../', @Table, '/')"/>
    <xsl:for-each select="$buttons">
      <xsl:text>        private void </xsl:text><xsl:value-of select="@Name"/><xsl:text>_Click(object sender, EventArgs e)&#10;        {&#10;</xsl:text>
      <xsl:if test="@Name = 'EditButton' or @Name = 'DeleteButton'">
        <xsl:text>            string[] keys = (string[])ViewState["Keys"];&#10;            for (int i = 0; i &lt; </xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items.Count; i++)&#10;            {&#10;</xsl:text>
        <xsl:text>                if (!((System.Web.UI.WebControls.CheckBox)</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items[i].FindControl("</xsl:text><xsl:value-of select="$chosen"/><xsl:text>")).Checked) continue;&#10;</xsl:text>
      </xsl:if>
      <xsl:choose>
        <xsl:when test="@Name = 'NewButton'"><xsl:text>            Response.Redirect(</xsl:text><xsl:value-of select="concat($folder, 'Add', $for, 'Record.aspx&quot;')"/><xsl:text>);&#10;</xsl:text></xsl:when>
        <xsl:when test="@Name = 'EditButton'">
          <xsl:text>                Response.Redirect(</xsl:text><xsl:value-of select="concat($folder, 'Edit', $for, 'Record.aspx?&quot;')"/><xsl:text> + </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.PrimaryKeyColumn().Name + "=" + Server.UrlEncode(keys[i]));&#10;            }&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="@Name = 'DeleteButton'">
          <xsl:text>                </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.DeleteRecord(keys[i]);&#10;            }&#10;            ShowRows((int)(ViewState["PageIndex"] ?? 0));&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="@Name = 'ExportButton'">
          <xsl:text>            Response.ContentType = "text/csv";&#10;            Response.AddHeader("Content-Disposition", "attachment; filename=</xsl:text><xsl:value-of select="$for"/><xsl:text>.csv");&#10;</xsl:text>
          <xsl:text>            Response.Write("</xsl:text><xsl:for-each select="$fields"><xsl:if test="position() &gt; 1">,</xsl:if><xsl:value-of select="@Field"/></xsl:for-each><xsl:text>\r\n");&#10;</xsl:text>
          <xsl:for-each select="$rows">
            <xsl:call-template name="rowsQuery">
              <xsl:with-param name="search" select="$search"/>
              <xsl:with-param name="filters" select="$filters"/>
              <xsl:with-param name="sorts" select="$sorts"/>
            </xsl:call-template>
          </xsl:for-each>
          <xsl:text>            foreach (</xsl:text><xsl:value-of select="$record"/><xsl:text> record in </xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.GetRecords(</xsl:text><xsl:text>search, query: query))&#10;                Response.Write(string.Join(",", new string[] {</xsl:text>
          <xsl:for-each select="$fields"><xsl:if test="position() &gt; 1">, </xsl:if><xsl:text>CsvValue(record, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>")</xsl:text></xsl:for-each>
          <xsl:text>}) + "\r\n");&#10;            Response.End();&#10;        }&#10;&#10;</xsl:text>
          <xsl:text>        // The text of the field's value as a CSV field: in quotes where it holds a comma, quote or line break.&#10;</xsl:text>
          <xsl:text>        private static string CsvValue(</xsl:text><xsl:value-of select="$record"/><xsl:text> record, string field)&#10;        {&#10;</xsl:text>
          <xsl:text>            string text = record.GetValue(Column(field)).ToString();&#10;</xsl:text>
          <xsl:text>            return text.IndexOfAny(new char[] { ',', '"', '\r', '\n' }) &lt; 0 ? text : "\"" + text.Replace("\"", "\"\"") + "\"";&#10;        }&#10;&#10;</xsl:text>
        </xsl:when>
        <xsl:when test="@Name = 'AddButton'">
          <xsl:text>            // The rows shown, as they are typed in, and an empty one after them, which Save adds.&#10;</xsl:text>
          <xsl:text>            System.Collections.Generic.List&lt;string&gt; keys = new System.Collections.Generic.List&lt;string&gt;((string[])ViewState["Keys"]);&#10;            keys.Add("");&#10;</xsl:text>
          <xsl:text>            System.Collections.Generic.List&lt;</xsl:text><xsl:value-of select="$record"/><xsl:text>&gt; records = new System.Collections.Generic.List&lt;</xsl:text><xsl:value-of select="$record"/><xsl:text>&gt;();&#10;            foreach (string key in keys)&#10;</xsl:text>
          <xsl:text>                records.Add((</xsl:text><xsl:value-of select="$record"/><xsl:text>)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.CreateRecord());&#10;</xsl:text>
          <xsl:text>            for (int i = 0; i &lt; </xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items.Count; i++)&#10;                ReadValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items[i], records[i]);&#10;</xsl:text>
          <xsl:text>            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataSource = records;&#10;            </xsl:text><xsl:value-of select="$panel"/><xsl:text>.DataBind();&#10;</xsl:text>
          <xsl:text>            for (int i = 0; i &lt; records.Count; i++)&#10;                ShowValues(</xsl:text><xsl:value-of select="$panel"/><xsl:text>.Items[i], records[i]);&#10;            ViewState["Keys"] = keys.ToArray();&#10;</xsl:text>
        </xsl:when>
        <xsl:otherwise><xsl:text>            Response.Redirect((string)ViewState["Back"] ?? </xsl:text><xsl:value-of select="concat($folder, 'Show', $for, 'Table.aspx&quot;')"/><xsl:text>);&#10;</xsl:text></xsl:otherwise>
      </xsl:choose>
      <xsl:if test="@Name != 'ExportButton'"><xsl:text>        }&#10;&#10;</xsl:text></xsl:if>
    </xsl:for-each>
    <xsl:text>        private void ShowValues</xsl:text><xsl:value-of select="$n"/><xsl:text>(System.Web.UI.Control container, </xsl:text><xsl:value-of select="$record"/><xsl:text> record)&#10;        {&#10;</xsl:text>
    <xsl:for-each select="$fields">
      <xsl:text>            ShowValue</xsl:text><xsl:value-of select="$n"/><xsl:text>(container, "</xsl:text><xsl:value-of select="@Name"/><xsl:text>", record, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>");&#10;</xsl:text>
    </xsl:for-each>
    <xsl:text>        }&#10;&#10;</xsl:text>
    <xsl:text>        private static void ShowValue</xsl:text><xsl:value-of select="$n"/><xsl:text>(System.Web.UI.Control container, string controlId, </xsl:text><xsl:value-of select="$record"/><xsl:text> record, string field)&#10;        {&#10;</xsl:text>
    <xsl:text>            ((System.Web.UI.ITextControl)container.FindControl(controlId)).Text = record.GetValue(Column</xsl:text><xsl:value-of select="$n"/><xsl:text>(field)).ToString();&#10;        }&#10;&#10;</xsl:text>
    <xsl:text>        private static GalvaVik.Base.Data.BaseColumn Column</xsl:text><xsl:value-of select="$n"/><xsl:text>(string field)&#10;        {&#10;</xsl:text>
    <xsl:text>            return (GalvaVik.Base.Data.BaseColumn)</xsl:text><xsl:value-of select="$table"/><xsl:text>.Instance.TableDefinition.ColumnList.GetByAnyName(field);&#10;        }&#10;</xsl:text>
  </xsl:template>

  <!-- The search (the text of its search box, else an empty text that finds every row; the value chosen in each
       filter; the sort link clicked) and the query (its WHERE clauses and sort orders) with which the table panel
       reads its rows. -->
  <xsl:template name="rowsQuery">
    <xsl:param name="search"/>
    <xsl:param name="filters"/>
    <xsl:param name="sorts"/>
    <xsl:if test="$search"><xsl:text>            GalvaVik.Base.Data.SearchFilter search = new GalvaVik.Base.Data.SearchFilter(</xsl:text><xsl:value-of select="gen:Identifier($search/@Name)"/><xsl:text>.Text, "</xsl:text><xsl:value-of select="$search/Passthrough[@Name = 'Fields']"/><xsl:text>", "</xsl:text><xsl:value-of select="$search/Passthrough[@Name = 'FilterOperator']"/><xsl:text>", bool.Parse("</xsl:text><xsl:value-of select="$search/Passthrough[@Name = 'CaseSensitive']"/><xsl:text>"));&#10;</xsl:text></xsl:if>
    <xsl:text>            GalvaVik.Base.Data.TableQuery query = new GalvaVik.Base.Data.TableQuery("</xsl:text><xsl:value-of select="Passthrough[@Name = 'DataReaderSortBy']"/><xsl:text>", "</xsl:text><xsl:value-of select="Passthrough[@Name = 'DataReaderAlwaysSortBy']"/><xsl:text>");&#10;</xsl:text>
    <xsl:for-each select="Query/WhereClause">
      <xsl:text>            query.Add</xsl:text><xsl:if test="Operand/Type = 'FieldReference'"><xsl:text>Field</xsl:text></xsl:if><xsl:text>("</xsl:text><xsl:value-of select="Field"/><xsl:text>", "</xsl:text><xsl:value-of select="Operator"/><xsl:text>", </xsl:text>
      <xsl:choose>
        <xsl:when test="not(Operand)"><xsl:text>null</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'QueryString'"><xsl:text>Request.QueryString[@"</xsl:text><xsl:value-of select="gen:Quoted(Operand/Value)"/><xsl:text>"]</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'LoggedInUserID'"><xsl:text>BaseClasses.Web.UI.WebControls.SignedInUser.UserId()</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'CustomFunction'"><xsl:value-of select="Operand/Value"/><xsl:text>()</xsl:text></xsl:when>
        <xsl:when test="Operand/Type = 'BuiltInFunction'"><xsl:value-of select="Operand/Value"/></xsl:when>
        <xsl:otherwise><xsl:text>@"</xsl:text><xsl:value-of select="gen:Quoted(Operand/Value)"/><xsl:text>"</xsl:text></xsl:otherwise>
      </xsl:choose>
      <xsl:text>);&#10;</xsl:text>
    </xsl:for-each>
    <xsl:if test="not($search)"><xsl:text>            GalvaVik.Base.Data.SearchFilter search = new GalvaVik.Base.Data.SearchFilter("", "", "Equals", false);&#10;</xsl:text></xsl:if>
    <xsl:for-each select="$filters"><xsl:text>            search = new GalvaVik.Base.Data.SearchFilter(</xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>.SelectedValue, "</xsl:text><xsl:value-of select="@Field"/><xsl:text>", "Equals", true, search);&#10;</xsl:text></xsl:for-each>
    <xsl:if test="$sorts"><xsl:text>            search.SortField = (string)ViewState["SortField"];&#10;            search.Descending = Equals(ViewState["Descending"], true);&#10;</xsl:text></xsl:if>
  </xsl:template>

  <!-- The Previous and Next buttons of a table panel's Pagination move its rows a page, its page size button to the first. -->
  <xsl:template match="Compositor" mode="pager">
    <xsl:variable name="n"><xsl:if test="preceding-sibling::Compositor[@Type = 'Table' or @Type = 'Record']"><xsl:value-of select="gen:Identifier(@Name)"/></xsl:if></xsl:variable>
    <xsl:variable name="pager" select="key('pager', @Name)/@Name"/>
    <xsl:variable name="p"><xsl:if test="../Compositor[@Name = concat($pager, 'PreviousPageButton')]"><xsl:value-of select="$pager"/></xsl:if></xsl:variable>
    <xsl:text>            </xsl:text><xsl:value-of select="$p"/><xsl:text>PreviousPageButton.Click += (sender, args) => ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>((int)ViewState["PageIndex</xsl:text><xsl:value-of select="$n"/><xsl:text>"] - 1);&#10;</xsl:text>
    <xsl:text>            </xsl:text><xsl:value-of select="$p"/><xsl:text>NextPageButton.Click += (sender, args) => ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>((int)ViewState["PageIndex</xsl:text><xsl:value-of select="$n"/><xsl:text>"] + 1);&#10;</xsl:text>
    <xsl:text>            </xsl:text><xsl:value-of select="$p"/><xsl:text>PageSizeButton.Click += (sender, args) => ShowRows</xsl:text><xsl:value-of select="$n"/><xsl:text>(0);&#10;</xsl:text>
  </xsl:template>

  <xsl:template match="Compositor" mode="signIn">
    <xsl:variable name="user" select="'BaseClasses.Web.UI.WebControls.SignedInUser'"/>
    <xsl:variable name="roles" select="gen:RolesTableClass()"/>
    <xsl:variable name="cancel" select="../Compositor[@Name = 'CancelButton']"/>
    <xsl:text>        protected override void OnInit(EventArgs e)&#10;        {&#10;            base.OnInit(e);&#10;            OKButton.Click += new EventHandler(OKButton_Click);&#10;</xsl:text>
    <xsl:if test="$cancel"><xsl:text>            CancelButton.Click += new EventHandler(CancelButton_Click);&#10;</xsl:text></xsl:if>
    <xsl:text>        }&#10;&#10;</xsl:text>
    <xsl:choose>
      <xsl:when test="@PanelType = 'Sign In'">
        <xsl:text>        // The user name and password are checked against the user table; a user signed in returns to the page asked for.&#10;</xsl:text>
        <xsl:text>        private void OKButton_Click(object sender, EventArgs e)&#10;        {&#10;</xsl:text>
        <xsl:text>            if (</xsl:text><xsl:value-of select="$user"/><xsl:text>.SignIn(UserName.Text, Password.Text, </xsl:text>
        <xsl:choose>
          <xsl:when test="$roles != ''"><xsl:value-of select="$roles"/><xsl:text>.Instance</xsl:text></xsl:when>
          <xsl:otherwise><xsl:text>null</xsl:text></xsl:otherwise>
        </xsl:choose>
        <xsl:text>))&#10;                </xsl:text><xsl:value-of select="$user"/><xsl:text>.ReturnToPage();&#10;</xsl:text>
        <xsl:if test="../Compositor[@Name = 'SignInMessage']"><xsl:text>            else&#10;                SignInMessage.Text = "The user name or password is not correct.";&#10;</xsl:text></xsl:if>
        <xsl:text>        }&#10;</xsl:text>
      </xsl:when>
      <xsl:otherwise>
        <xsl:text>        // The user is signed out when the page opens.&#10;</xsl:text>
        <xsl:text>        protected override void OnLoad(EventArgs e)&#10;        {&#10;            base.OnLoad(e);&#10;            if (!IsPostBack) </xsl:text><xsl:value-of select="$user"/><xsl:text>.SignOut();&#10;        }&#10;&#10;</xsl:text>
        <xsl:text>        private void OKButton_Click(object sender, EventArgs e)&#10;        {&#10;            </xsl:text><xsl:value-of select="$user"/><xsl:text>.ReturnToPage();&#10;        }&#10;</xsl:text>
      </xsl:otherwise>
    </xsl:choose>
    <xsl:if test="$cancel">
      <xsl:text>&#10;        private void CancelButton_Click(object sender, EventArgs e)&#10;        {&#10;            </xsl:text><xsl:value-of select="$user"/><xsl:text>.ReturnToPage();&#10;        }&#10;</xsl:text>
    </xsl:if>
  </xsl:template>

  <xsl:template match="Compositor" mode="declare">
    <xsl:text>        protected </xsl:text><xsl:value-of select="gen:ControlClass(@Type)"/><xsl:text> </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>;&#10;</xsl:text>
  </xsl:template>
</xsl:stylesheet>
