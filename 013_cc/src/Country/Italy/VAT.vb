' Splits an amount into taxable base and VAT at a percentage rate, rounding to a configurable
' number of decimal places (2 by default). Setting the base or the total derives the other values
' through the shared FromVATBase and FromTotalAmount functions, while setting the VAT amount
' derives the base by dividing by the rate. The setters read the current VATRate and
' DecimalPlaces, so those must be set first; changing them later does not recompute stored
' amounts. The Lire functions work in whole units, rounding the VAT up from a base and the base
' down from a total.
Namespace Country.Italy

    Public Class VAT

        Private mVATBase As Decimal
        Private mVATAmount As Decimal
        Private mVATRate As Single
        Private mDecimalPlaces As Integer = 2

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The rate is assigned before the base because the base setter computes the VAT from it.
        ''' </summary>
        Public Sub New(ByVal VATBase As Decimal, ByVal VATRate As Integer)

            Me.VATRate = VATRate
            Me.VATBase = VATBase

        End Sub

        <Meta.ShortDescription("VAT Base"), Meta.DescriptionResID(0), Meta.IsBindable(False), Meta.Browsable(Meta.InteractionType.None)> _
        Public Property VATBase() As Decimal
            Get
                Return mVATBase
            End Get
            Set(ByVal Value As Decimal)

                mVATBase = Math.Round(Value, DecimalPlaces, MidpointRounding.AwayFromZero)
                ' The VAT is computed from the unrounded input, e.g. base 100.00 at rate 22 gives
                ' 22.00.
                mVATAmount = FromVATBase(Value, VATRate, DecimalPlaces)

            End Set
        End Property

        <Meta.ShortDescription("VAT Amount"), Meta.DescriptionResID(0), Meta.IsBindable(False), Meta.Browsable(Meta.InteractionType.None)> _
        Public Property VATAmount() As Decimal
            Get
                Return mVATAmount
            End Get
            Set(ByVal Value As Decimal)

                mVATAmount = Math.Round(Value, DecimalPlaces, MidpointRounding.AwayFromZero)
                ' The base is the amount times 100 over the rate, e.g. 22 at rate 22 gives 100.00.
                mVATBase = Math.Round(Value * 100 / VATRate, DecimalPlaces, MidpointRounding.AwayFromZero)

            End Set
        End Property

        <Meta.ShortDescription("Total Amount"), Meta.DescriptionResID(0), Meta.IsBindable(False), Meta.Browsable(Meta.InteractionType.None)> _
        Public Property TotalAmount() As Decimal
            Get
                Return VATAmount + VATBase
            End Get
            Set(ByVal Value As Decimal)
                ' The base is what remains of the total, so base plus VAT equals the total
                ' exactly, e.g. 122 at 22 gives VAT 22 and base 100.
                mVATAmount = FromTotalAmount(Value, VATRate, DecimalPlaces)
                mVATBase = Value - mVATAmount

            End Set
        End Property

        <Meta.ShortDescription("VAT Rate"), Meta.DescriptionResID(0), Meta.IsBindable(False), Meta.Browsable(Meta.InteractionType.None)> _
        Public Property VATRate() As Single
            Get
                Return mVATRate
            End Get
            Set(ByVal Value As Single)

                mVATRate = Value

            End Set
        End Property

        <Meta.ShortDescription("Decimal Places"), Meta.DescriptionResID(0), Meta.IsBindable(False), Meta.Browsable(Meta.InteractionType.None)> _
        Public Property DecimalPlaces() As Integer
            Get
                Return mDecimalPlaces
            End Get
            Set(ByVal Value As Integer)

                mDecimalPlaces = Value

            End Set
        End Property


        Public Shared Function FromVATBase(ByVal VATBase As Decimal, ByVal VATRate As Single) As Decimal

            Return FromVATBase(VATBase, VATRate, 2)

        End Function

        Public Shared Function FromVATBase(ByVal VATBase As Decimal, ByVal VATRate As Single, ByVal DecimalPlaces As Integer) As Decimal

            Dim dec As Decimal

            ' Above two places the product is rounded once; otherwise, when cc.Get.DecimalsDigitOf
            ' gives 5 at one place past DecimalPlaces, the product is first rounded to that extra
            ' place before the final rounding.
            If DecimalPlaces > 2 Then
                dec = Math.Round(VATBase * VATRate / 100, DecimalPlaces, MidpointRounding.AwayFromZero)
            Else
                dec = VATBase * VATRate / 100
                If cc.Get.DecimalsDigitOf(dec, DecimalPlaces + 1) = 5 Then
                    dec = Math.Round(VATBase * VATRate / 100, DecimalPlaces + 1, MidpointRounding.AwayFromZero)
                End If

                dec = Math.Round(dec, DecimalPlaces, MidpointRounding.AwayFromZero)
            End If

            Return dec

        End Function

        Public Shared Function FromVATBaseLire(ByVal VATBase As Decimal, ByVal VATRate As Single) As Decimal

            ' Adding 0.999999 then flooring rounds any fraction of at least 0.000001 up, e.g. 1001
            ' at 22 gives 220.22 and so 221, while 1000 gives exactly 220.
            Return Math.Floor(VATBase * VATRate / 100 + 0.999999)

        End Function

        Public Shared Function FromTotalAmount(ByVal TotalAmount As Decimal, ByVal VATRate As Single) As Decimal

            Return FromTotalAmount(TotalAmount, VATRate, 2)

        End Function


        Public Shared Function FromTotalAmount(ByVal TotalAmount As Decimal, ByVal VATRate As Single, ByVal DecimalPlaces As Integer) As Decimal

            Dim dec As Decimal

            ' The base is the total divided by 1 plus rate over 100, rounded, and the VAT is what
            ' remains, e.g. 122 at 22 gives base 100 and VAT 22.
            dec = Math.Round(TotalAmount / ((VATRate + 100) / 100), DecimalPlaces, MidpointRounding.AwayFromZero)

            Return TotalAmount - dec

        End Function

        Public Shared Function FromTotalAmountLire(ByVal TotalAmount As Decimal, ByVal VATRate As Single) As Decimal

            Dim dec As Decimal

            ' The base is floored, so the VAT takes the fraction, e.g. 1000 at 22 gives base 819
            ' (from 819.67) and VAT 181.
            dec = Math.Floor(TotalAmount / ((CDec(VATRate) + 100) / 100))

            Return TotalAmount - dec

        End Function

    End Class

End Namespace
