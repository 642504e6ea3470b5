' Holds reserved-word settings in one lazily created shared instance. ActiveInstance builds and
' initializes that instance on first use, and Reset discards it so the next access builds it
' again. The properties are thin wrappers over public fields, and GetSimpleSetting reads single
' values from a settings document whose root element is ReservedWords.
Option Strict On
Option Explicit On 

Imports System.Xml
Imports BaseClasses
Imports BaseClasses.Utils

Namespace Designer


    Partial Friend Class ReservedWordRegistry
        ''' <summary>
        ''' Backing store for ReservedWords; the property hands out this same table object.
        ''' </summary>
        Friend WordTable As System.Collections.Hashtable
        Friend Prefix As String
        Friend Suffix2 As String
        Friend WordValue As String
        Friend Category2 As String

        ''' <summary>
        ''' ReservedWordsKey is the root element of every query that GetSimpleSetting builds.
        ''' </summary>
        Friend Shared ReadOnly ReservedWordsKey As String = "ReservedWords"
        Friend Shared ReadOnly WordKey As String = "Word"
        Friend Shared ReadOnly GlobalPrefixKey As String = "GlobalPrefix"
        Friend Shared ReadOnly GlobalSuffixKey As String = "GlobalSuffix"


        ''' <summary>
        ''' Shared by all callers; while it is Nothing, the next read of ActiveInstance builds a new
        ''' instance.
        ''' </summary>
        Friend Shared _instance As ReservedWordRegistry = Nothing

        Friend Property ReservedWords As System.Collections.Hashtable
            Get
                Return WordTable
            End Get
            Set(ByVal value As System.Collections.Hashtable)
                WordTable = value
            End Set
        End Property

        Friend Shared ReadOnly Property ActiveInstance As ReservedWordRegistry
            Get
                ' Initialize runs once for each created instance, before the instance is returned.
                If _instance Is Nothing Then
                    _instance = New ReservedWordRegistry
                    _instance.Initialize()
                End If

                Return _instance
            End Get
        End Property

        Friend Property GlobalPrefix As String
            Get
                Return Prefix
            End Get
            Set(ByVal value As String)
                Prefix = value
            End Set
        End Property

        Friend Property Suffix As String
            Get
                Return Suffix2
            End Get
            Set(ByVal value As String)
                Suffix2 = value
            End Set
        End Property

        Private Property Word As String
            Get
                Return WordValue
            End Get
            Set(ByVal value As String)
                WordValue = value
            End Set
        End Property

        Friend Property Category As String
            Get
                Return Category2
            End Get
            Set(ByVal value As String)
                Category2 = value
            End Set
        End Property

        ''' <summary>
        ''' Clears the shared instance rather than this object's fields, so callers still holding
        ''' the old instance keep using it.
        ''' </summary>
        Friend Sub Reset()
            _instance = Nothing
        End Sub


        ''' <summary>
        ''' Queries "/ReservedWords/" plus Name, so GlobalPrefix becomes
        ''' /ReservedWords/GlobalPrefix, and returns the text of the first match. A missing element
        ''' gives an empty string, and so does any exception, after it is logged to the event log.
        ''' Callers therefore cannot tell a blank value from a missing or failed one.
        ''' </summary>
        Private Function GetSimpleSetting(ByVal Name As String, ByVal xDoc As XmlDocument) As String

            Try
                Dim xpath As String = "/" & ReservedWordsKey & "/" & Name
                Dim xNode As XmlNode
                xNode = xDoc.SelectSingleNode(xpath)


                If Not xNode Is Nothing Then
                    Return xNode.InnerText
                End If

                Return ""
            Catch ex As Exception

                MiscUtils.LogApplicationEvent(ex.Message, Diagnostics.EventLogEntryType.Error, False)
                Return ""
            End Try

        End Function

    End Class


End Namespace
