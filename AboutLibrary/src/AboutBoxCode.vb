' Part of the maker's own library (not to be had): RTQuotesXLForm.vb imports this class and uses
' none of its members, so it only has to exist.
Public Class AboutBoxCode
End Class
