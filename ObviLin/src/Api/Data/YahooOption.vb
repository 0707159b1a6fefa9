Namespace Api.Data
    ''' <summary>
    ''' Option row that adds the price change to the CBOEOption fields.
    ''' </summary>
    Public Class YahooOption
        Inherits CBOEOption

        Private m_Change As Decimal

        Public Sub New()
        End Sub

        Public ReadOnly Property Change() As Decimal
            Get
                Return m_Change
            End Get
        End Property

        ''' <summary>
        ''' Parses the Yahoo Xml row for calls.
        ''' </summary>
        ''' <param name="s">a ROW XmlElement.</param>
        Friend Sub CreateCall(ByRef s As System.Xml.Linq.XElement)
            ' Calls and puts share one row layout and one parser, so the object itself does not
            ' record which kind it is.
            AssignValues(s)
        End Sub

        ''' <summary>
        ''' Parses the Yahoo Xml row for puts.
        ''' </summary>
        ''' <param name="s">a ROW XmlElement.</param>
        Friend Sub CreatePut(ByRef s As System.Xml.Linq.XElement)
            AssignValues(s)
        End Sub

        ''' <summary>
        ''' Parses the Yahoo Xml row for puts/calls.
        ''' </summary>
        ''' <param name="s">a ROW XmlElement.</param>
        Private Sub AssignValues(ByRef s As System.Xml.Linq.XElement)
            If (Not s Is Nothing) AndAlso (Not s.Attribute("strike") Is Nothing) Then
                ' Name holds the strike attribute text as written. Strike holds the number parsed
                ' from the strike child element.
                Me.Name = s.Attribute("strike").Value
                If s.HasElements Then
                    ' Every child element read here must exist. XElement.Element returns Nothing
                    ' for a missing name, and reading .Value on Nothing throws.
                    Me.Strike = ToNumber(s.Element("strike").Value)
                    Me.LastSalePrice = ToNumber(s.Element("lastsale").Value)
                    m_Change = ToNumber(s.Element("change").Value)
                    Me.Bid = ToNumber(s.Element("bid").Value)
                    Me.Ask = ToNumber(s.Element("ask").Value)
                    Me.Volume = ToNumber(s.Element("vol").Value)
                    Me.OpenInterest = ToNumber(s.Element("openint").Value)
                End If
            End If
        End Sub

        Friend Sub SetExpDate(ByRef s As String)
            Me.ExpirationDate = FromYahooYQLFormatDateToDate(s)
        End Sub

    End Class

End Namespace
