' Pairs a foreign key column definition with a primary key column definition, both set through the
' constructor, and can also carry a ColumnInfo assigned later. Each property only reads or writes
' its Friend field, so field access and property access behave the same.
#Region " Imports "

Option Strict On

Imports System.Windows.Forms

Imports BaseClasses.Utils

Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema
Imports GalvaVik.DesignerUI.FieldEditor

#End Region

Namespace DesignerUI

    Friend Class KeyPair
        Friend _foreignKeyColumn As ColumnDefinition
        Friend _primaryKeyColumn As ColumnDefinition
        ''' <summary>
        ''' The constructor does not set this field, so it stays Nothing until TheCreatedVFK is
        ''' assigned.
        ''' </summary>
        Friend _mapping As SchemaHelpers.ColumnInfo

        Friend Sub New(ByVal ForeignKey As ColumnDefinition, ByVal PrimaryKey As ColumnDefinition)
            Me._foreignKeyColumn = ForeignKey
            Me._primaryKeyColumn = PrimaryKey
        End Sub

        Friend Property TheForeignKey() As ColumnDefinition
            Get
                Return _foreignKeyColumn
            End Get
            Set(ByVal value As ColumnDefinition)
                _foreignKeyColumn = value
            End Set
        End Property

        Friend Property ThePrimaryKey() As ColumnDefinition
            Get
                Return _primaryKeyColumn
            End Get
            Set(ByVal value As ColumnDefinition)
                _primaryKeyColumn = value
            End Set
        End Property

        Friend Property TheCreatedVFK() As SchemaHelpers.ColumnInfo
            Get
                Return _mapping
            End Get
            Set(ByVal value As SchemaHelpers.ColumnInfo)
                _mapping = value
            End Set
        End Property
    End Class

End Namespace
