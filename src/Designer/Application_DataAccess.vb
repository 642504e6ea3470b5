Option Strict Off
option explicit on 
Imports GalvaVik.Base

Imports System.Runtime.Serialization
Imports GalvaVik.Base.Data

Namespace Designer

''' <summary>
''' Table access class for Application_Data table
''' </summary>
<Serializable()> _
Public class Application_DataAccess
    Inherits Application_DataAccessGen
    Implements ISerializable, ISingleton

    ''' <summary>
    ''' Created on the first read of Instance and shared by every caller after that.
    ''' </summary>
    Private Shared _instance as Application_DataAccess = Nothing
#Region "ISerializable interface"
    ''' <include file='Comments/combinedcomments.xml' path='//comments[@tag="ISerializable"]/comment[@name="GetObjectData"]/*' />
    Protected Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        ' Only the helper type is written, so deserializing yields the process's existing
        ' singleton rather than a second copy.
        info.SetType(GetType(Application_DataAccess_SerializationHelper))
    End Sub

    ''' <summary>
    ''' Singleton helper class to ensure singleton gets deserialized correctly.
    ''' </summary>
    <serializable()> Private class Application_DataAccess_SerializationHelper
        Implements IObjectReference

        Public function GetRealObject(context as StreamingContext) as Object Implements IObjectReference.GetRealObject
            ' Resolves the deserialized placeholder to the live instance.
            return Application_DataAccess.Instance
        End function
    End class

#End Region
    ''' <summary>
    ''' Returns the single instance of the Application_DataAccess class.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As Application_DataAccess
        Get
            if IsNothing(	_instance) then
        	    _instance = New Application_DataAccess()
	        End if

            ' added to fix problem with IDE stealing our current directory setting.
            IO.Directory.SetCurrentDirectory(CommonUtils.GetCodePath())
			' Assigning to the property name sets the Get's return value.
			Instance = _instance
        End Get
    End Property

#Region " Constructors "
    ''' <summary>
    ''' Protected so that callers go through Instance. All setup happens in the base constructor.
    ''' </summary>
    Protected Sub New()
 
    End Sub

    
#End Region


''' <summary>
    ''' Creates a new Application_Data record with the given values.
    ''' </summary>
    ''' <param name="Table_NameValue">The Table_Name value.</param>
    ''' <param name="Table_TypeValue">The Table_Type value.</param>
    ''' <param name="Application_IdValue">The Application_Id value.</param>
    ''' <param name="Source_XMLValue">The Source_XML value.</param>
    ''' <param name="Source_VersionValue">The Source_Version value.</param>
    ''' <param name="Deployed_XMLValue">The Deployed_XML value.</param>
    ''' <param name="Deployed_VersionValue">The Deployed_Version value.</param>
    ''' <param name="DB_Connection_NameValue">The DB_Connection_Name value.</param>
    ''' <param name="Table_StatusValue">The Table_Status value.</param>
    ''' <returns>The <see cref="KeyValue" /> of the newly created record.</returns>
    Public Overrides Function CreateRecord(Table_NameValue As String, Table_TypeValue As String, Application_IdValue As String, Source_XMLValue As String, Source_VersionValue As String, Deployed_XMLValue As String, Deployed_VersionValue As String, DB_Connection_NameValue As String, Table_StatusValue As String) As KeyValue
        ' Same fields as the base version, plus both date stamps and a refresh of the parent
        ' application after the insert.
        Dim tableRecord As IRecordWithPrimaryKey
        Dim keyVal As KeyValue

        tableRecord = Me.CreateRecord()
        Dim createDate As ColumnValue
        
		tableRecord.SetString(Application_IdValue, Application_IdColumn)
    
        ' One timestamp is used for both columns, so create_date and update_date are equal on a
        ' new record.
        createDate = New Columnvalue(System.DateTime.Now)

        tableRecord.SetValue(createDate, Create_DateColumn)
		tableRecord.SetValue(createDate, Update_DateColumn)
        tableRecord.SetString(Table_NameValue, Table_NameColumn)
        tableRecord.SetString(Table_TypeValue, Table_TypeColumn)
        tableRecord.SetString(Source_XMLValue, Source_XMLColumn)
        tableRecord.SetString(Source_VersionValue, Source_VersionColumn)
        tableRecord.SetString(Deployed_XMLValue, Deployed_XMLColumn)
        tableRecord.SetString(Deployed_VersionValue, Deployed_VersionColumn)
        tableRecord.SetString(DB_Connection_NameValue, DB_Connection_NameColumn)
        tableRecord.SetString(Table_StatusValue, Table_StatusColumn)
        tableRecord.Create()

		' The parent is refreshed only when an application id was supplied. CType throws on
		' non-numeric text, and by then the record has already been created.
		If Not IsNothing(Application_IdValue)  AndAlso (Application_IdValue<> "") Then
			' The parent is fetched as mutable (True) because setUpdate_Date changes it.
			Dim oParent As ApplicationRecord = ApplicationAccess.Instance.GetRecord(CType(Application_IdValue, Integer), True)
			If Not IsNothing(oParent) Then
				oParent.setUpdate_Date()
			End If
    	End If

        ' Read after Create because the identity id exists only once the record is inserted.
        keyVal = tableRecord.GetID()
        Return keyVal

    End Function
End Class

End Namespace
