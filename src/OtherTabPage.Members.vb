Partial Class OtherTabPage
    Partial Class OtherDragItem
        Private m_valueName As String
        Private m_names As String()
        Private m_genTagPrototype As String
        Private m_canDrop As Boolean
        Private m_payload As DesignerUI.PageDesignerPanel.NameValuePair2

        ''' <summary>
        ''' Keeps the five values as passed, without checks; the names array is stored by reference,
        ''' so later changes the caller makes to its elements show here too.
        ''' </summary>
        Friend Sub New(ByVal valueName As String, ByVal names As String(), ByVal genTagPrototype As String, ByVal canDrop As Boolean, ByVal payload As DesignerUI.PageDesignerPanel.NameValuePair2)
            m_valueName = valueName
            m_names = names
            m_genTagPrototype = genTagPrototype
            m_canDrop = canDrop
            m_payload = payload
        End Sub
    End Class
End Class
