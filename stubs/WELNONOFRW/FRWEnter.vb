'-----------------------------------------------------------------------------------------------------
' STAND-IN: replaces the maker's framework assembly WELNONOFRW, which is not available.
' Module FRWEnter: the positions of the page hidden value MID|SCR|MPT|ACR.
'-----------------------------------------------------------------------------------------------------
Namespace WELNONOFRW.FRW
    Public Module FRWEnter
        Public Enum PageHdnValEnum
            MId = 1
            ScrId = 2
            MenuPath = 3
            AccRights = 4
        End Enum
    End Module
End Namespace
