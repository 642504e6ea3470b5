Option Strict Off
option explicit on 
Imports GalvaVik.Base

Imports System.Runtime.Serialization
Imports GalvaVik.Base.Data

Namespace Designer

''' <summary>
''' Table access class for Application table
''' </summary>
<Serializable()> _
Public class ApplicationAccess
    Inherits ApplicationAccessGen
    Implements ISerializable, ISingleton

    ''' <summary>
    ''' Created on the first read of Instance and shared afterwards, including by Application_Data
    ''' records that refresh their parent.
    ''' </summary>
    Private Shared _instance as ApplicationAccess = Nothing
#Region "ISerializable interface"
    ''' <include file='Comments/combinedcomments.xml' path='//comments[@tag="ISerializable"]/comment[@name="GetObjectData"]/*' />
    Protected Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        ' Only the helper type is written, so deserializing resolves to the existing singleton
        ' instead of a copy.
        info.SetType(GetType(ApplicationAccess_SerializationHelper))
    End Sub

    ''' <summary>
    ''' Singleton helper class to ensure singleton gets deserialized correctly.
    ''' </summary>
    <serializable()> Private class ApplicationAccess_SerializationHelper
        Implements IObjectReference

        Public function GetRealObject(context as StreamingContext) as Object Implements IObjectReference.GetRealObject
            ' Hands back the live instance in place of the deserialized placeholder.
            return ApplicationAccess.Instance
        End function
    End class

#End Region
    ''' <summary>
    ''' Returns the single instance of the ApplicationAccess class.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As ApplicationAccess
        Get
            if IsNothing(	_instance) then
        	    _instance = New ApplicationAccess()
	        End if

            ' added to fix problem with IDE stealing our current directory setting.
            IO.Directory.SetCurrentDirectory(CommonUtils.GetCodePath())
			' Assigning to the property name sets the Get's return value.
			Instance = _instance
        End Get
    End Property

#Region " Constructors "
    ''' <summary>
    ''' Protected so that callers go through Instance. Setup happens in the base constructor.
    ''' </summary>
    Protected Sub New()
 
    End Sub

    
#End Region


''' <summary>
    ''' Creates a new Application record with the given values.
    ''' </summary>
    ''' <param name="NameValue">The Name value.</param>
    ''' <param name="Short_NameValue">The Short_Name value.</param>
    ''' <param name="DirectoryValue">The Directory value.</param>
    ''' <param name="DescriptionValue">The Description value.</param>
    ''' <param name="ThemeValue">The Theme value.</param>
    ''' <returns>The <see cref="KeyValue" /> of the newly created record.</returns>
    Public Overloads Function CreateRecord(NameValue As String, Short_NameValue As String, DirectoryValue As String, DescriptionValue As String, ThemeValue As String) As KeyValue
        ' An Overloads addition rather than an override: the base class declares no parameterized
        ' CreateRecord.
        Dim tableRecord As IRecordWithPrimaryKey
        Dim keyVal As KeyValue

        tableRecord = Me.CreateRecord()
        Dim createDate As ColumnValue
        
        ' One timestamp is shared by create_date and update_date, so both are equal on a new
        ' application.
        createDate = New Columnvalue(System.DateTime.Now)

        tableRecord.SetValue(createDate, Create_dateColumn)
		tableRecord.SetValue(createDate, Update_dateColumn)
        tableRecord.SetString(NameValue, NameColumn)
        tableRecord.SetString(Short_NameValue, Short_nameColumn)
        tableRecord.SetString(DirectoryValue, DirectoryColumn)
        tableRecord.SetString(DescriptionValue, DescriptionColumn)
        tableRecord.SetString(ThemeValue, ThemeColumn)
        ' The record is written here. The identity id is read only after the insert.
        tableRecord.Create()

        keyVal = tableRecord.GetID()
        Return keyVal

    End Function
End Class

End Namespace
