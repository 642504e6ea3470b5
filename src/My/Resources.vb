Namespace My

    ''' <summary>
    ''' The menu images of the program. The image files are not part of the source, so each is a
    ''' blank 16 x 16 placeholder, made once and shared.
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' Keyed by exact, case-sensitive name (ordinal comparer); holds every placeholder made so
        ''' far, and nothing in this module ever removes an entry, so each bitmap lives as long as
        ''' the program.
        ''' </summary>
        Private ReadOnly _images As New Dictionary(Of String, Bitmap)(StringComparer.Ordinal)

        ''' <summary>
        ''' Returns the cached bitmap for the name, making it on the first request; the lock spans
        ''' both the lookup and the add, so two threads asking for the same new name cannot both
        ''' create one, and the second Add cannot throw on a duplicate key.
        ''' </summary>
        Private Function Placeholder(ByVal name As String) As Bitmap
            SyncLock _images
                Dim image As Bitmap = Nothing
                If Not _images.TryGetValue(name, image) Then
                    image = New Bitmap(16, 16)
                    ' The Tag records the key, so code holding only the image can tell which
                    ' property it came from.
                    image.Tag = name
                    _images.Add(name, image)
                End If
                ' The same instance goes to every caller, so a caller that disposed of it or drew
                ' on it would change it for all the others.
                Return image
            End SyncLock
        End Function

        ''' <summary>
        ''' Each property passes its own name as the key: the first read of BaseClass makes its
        ''' bitmap, and every later read returns that same object.
        ''' </summary>
        Friend ReadOnly Property BaseClass() As Bitmap
            Get
                Return Placeholder("BaseClass")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_AppWizard() As Bitmap
            Get
                Return Placeholder("Bmp_16_AppWizard")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_AssemblyInfo() As Bitmap
            Get
                Return Placeholder("Bmp_16_AssemblyInfo")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_ConfStartPage() As Bitmap
            Get
                Return Placeholder("Bmp_16_ConfStartPage")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_EditPageProp() As Bitmap
            Get
                Return Placeholder("Bmp_16_EditPageProp")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_GenerateInstaller() As Bitmap
            Get
                Return Placeholder("Bmp_16_GenerateInstaller")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_NewQuery() As Bitmap
            Get
                Return Placeholder("Bmp_16_NewQuery")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_SyncDBSchema() As Bitmap
            Get
                Return Placeholder("Bmp_16_SyncDBSchema")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_SyncData() As Bitmap
            Get
                Return Placeholder("Bmp_16_SyncData")
            End Get
        End Property

        Friend ReadOnly Property Bmp_16_SyncTableColumns() As Bitmap
            Get
                Return Placeholder("Bmp_16_SyncTableColumns")
            End Get
        End Property

        ''' <summary>
        ''' These keys start in lower case; since the comparer is ordinal, a name differing only in
        ''' case, such as Bmp_16_cart, would be a separate entry with its own bitmap.
        ''' </summary>
        Friend ReadOnly Property bmp_16_cart() As Bitmap
            Get
                Return Placeholder("bmp_16_cart")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_codedocs() As Bitmap
            Get
                Return Placeholder("bmp_16_codedocs")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_email() As Bitmap
            Get
                Return Placeholder("bmp_16_email")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_forums() As Bitmap
            Get
                Return Placeholder("bmp_16_forums")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_help() As Bitmap
            Get
                Return Placeholder("bmp_16_help")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_roles() As Bitmap
            Get
                Return Placeholder("bmp_16_roles")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_troubleshooting() As Bitmap
            Get
                Return Placeholder("bmp_16_troubleshooting")
            End Get
        End Property

        Friend ReadOnly Property bmp_16_video() As Bitmap
            Get
                Return Placeholder("bmp_16_video")
            End Get
        End Property

    End Module

End Namespace
