' Declares, as one part of the partial MainForm form class, fifty-eight Friend WithEvents fields
' of type Genghis CoolMenuItem: fifty ClickMenuItem, seven PlainMenuItem and two PopupMenuItem
' fields. Nothing in this part creates, configures or arranges the items, so each field holds
' Nothing until it is assigned. Because every field is declared WithEvents, the class's
' event-handler bindings follow whatever object each field currently holds.
Namespace DesignerUI.Main

    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Declaring a field WithEvents means a method with a Handles clause naming this field is
        ''' attached to the object it holds. Assigning a new object detaches that handler from the
        ''' old object and attaches it to the new one, and assigning Nothing detaches it.
        ''' </summary>
        Friend WithEvents PopupMenuItem01 As Genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' The ClickMenuItem numbers run from 01 to 50 without gaps, with the Plain and Popup
        ''' fields placed between them. Declaration order has no run-time effect by itself; any menu
        ''' order comes from how the items are added to their parents.
        ''' </summary>
        Friend WithEvents ClickMenuItem01 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem02 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem03 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents PlainMenuItem01 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem04 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem05 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem06 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem07 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem08 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem09 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem10 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem11 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem12 As Genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' Friend access lets any code in the same assembly read or replace these fields. Replacing
        ''' one also moves its WithEvents handler bindings to the new object.
        ''' </summary>
        Friend WithEvents PlainMenuItem02 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents PlainMenuItem03 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem13 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem14 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem15 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem16 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem17 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem18 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem19 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem20 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents PlainMenuItem04 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem21 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem22 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem23 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem24 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem25 As Genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' Like every other field here, this one is typed as CoolMenuItem instead of a separate
        ''' type. Its name is the only thing that sets it apart in this declaration.
        ''' </summary>
        Friend WithEvents PopupMenuItem02 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem26 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem27 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem28 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem29 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem30 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem31 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents PlainMenuItem05 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem32 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem33 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem34 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem35 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem36 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem37 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem38 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem39 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem40 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem41 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem42 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem43 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem44 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents PlainMenuItem06 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem45 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem46 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem47 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents PlainMenuItem07 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem48 As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ClickMenuItem49 As Genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' Handles clauses refer to fields by name at compile time. Renaming or removing any field
        ''' here therefore means updating every Handles clause and reference that uses that name.
        ''' </summary>
        Friend WithEvents ClickMenuItem50 As Genghis.Windows.Forms.CoolMenuItem
    End Class


End Namespace
