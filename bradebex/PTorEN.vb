' Which joint GetNewL_Horizontal moves (its STandEN): pt the first line's end point (2), en the next line's start point (1),
' as the sibling calls in Newbox.LeftCorners pass them.
Public Enum PTorEN
    pt = 2
    en = 1
End Enum
