' Produces single pseudo-random draws from a string seed. Each read of NewRandomNumber hashes the
' current seed with SHA-1 and seeds a fresh ALGLIB hqrnd generator from two 32-bit words of the
' digest. It then draws from the chosen distribution and appends "q" to the seed. A given starting
' seed therefore always yields the same sequence, and ResetSeed restarts or redirects it.
Imports System.Security.Cryptography
Imports alglib

''' <summary>
''' RandomNumbers module used to generate different distributions using 
''' http://www.alglib.net dll's for real number generators.  Can only generate 
''' single records at a time.
''' 
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class RandomNumbers
    Implements ICloneable

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' RndSet keeps only the seed string, the default distribution code and the degrees of freedom.
    ''' Generator state is rebuilt from the seed on every draw, so no generator object survives
    ''' between calls.
    ''' </summary>
    <Serializable()>
    Public Class RndSet
        Implements ICloneable
        ''' <summary>
        ''' Codes: 1 uniform, 2 sine of a uniform angle, 3 ±1, 4 Student's t or Gaussian; any other
        ''' code draws 0.
        ''' </summary>
        Private Distribution As Integer
        Private mySeed As String = ""

        ''' <summary>
        ''' dof is read only by distribution 4, where a value of 0 or below selects the Gaussian
        ''' branch.
        ''' </summary>
        Public Sub New(ByVal Seed As String, ByVal SetDistribution As Integer, Optional ByVal dof As Double = 0.0)
            mySeed = Seed
            Distribution = SetDistribution
            mydof = dof
        End Sub

        ''' <summary>
        ''' The position in the sequence lives in the immutable seed string, so a clone continues
        ''' independently and its next draw equals the original's next draw.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Replacing the seed restarts the sequence: the next draw depends only on NewSeed.
        ''' </summary>
        Public Sub ResetSeed(NewSeed As String)
            mySeed = NewSeed
        End Sub

        ''' <summary>
        ''' The next draw, without Gaussian truncation (callers apply their own limits). NewDistribution
        ''' of 0 or below uses the distribution given to the constructor.
        ''' </summary>
        Public Function Out(ByVal NewDistribution As Integer) As Double
            Return NewRandomNumber(NewDistribution, 0.0, 0.0)
        End Function

        ''' <summary>
        ''' The string's 32-bit hash code is shifted by 2^31 + 1 and divided by 2^32 − 1; for
        ''' example, −2^31 maps to 1/(2^32 − 1). The negative argument makes Rnd reseed from that
        ''' value and return its first number.
        ''' </summary>
        Private Function OldRndFromHash(Hash As String) As Double
            Dim RndNumber As Double
            Dim ModRndNumber As Double
            RndNumber = Hash.GetHashCode()
            ModRndNumber = (1 + RndNumber + Int(2 ^ 31)) / (2 ^ 32 - 1)
            Return Rnd(-ModRndNumber) ' setting seed with negative number
        End Function

        Private mydof As Double = 0.0
        ''' <summary>
        ''' Default property, so an RndSet can be indexed as rs(distribution, upper, lower). The
        ''' limits affect only the Gaussian branch, and a limit of 0 or below disables that side.
        ''' </summary>
        Default Public ReadOnly Property NewRandomNumber(ByVal NewDistribution As Integer, ByVal UpperGaussianLimit As Double, ByVal LowerGaussianLimit As Double) As Double

            Get
                Dim ii() As Byte
                Using SHA1 As New SHA1CryptoServiceProvider
                    ' The seed is hashed as UTF-16 bytes, so equal strings always give equal
                    ' digests.
                    ii = SHA1.ComputeHash(Text.Encoding.Unicode.GetBytes(mySeed))
                End Using
                Dim seed1 As Integer
                Dim seed2 As Integer
                ' Bytes 0–3 and 16–19 of the 20-byte digest become the two hqrnd seeds and are
                ' made non-negative below.
                seed1 = BitConverter.ToInt32(ii, 0)
                seed2 = BitConverter.ToInt32(ii, 16)
                If (seed1 < 0) Then seed1 = -seed1
                If (seed2 < 0) Then seed2 = -seed2
                Dim state As New hqrndstate
                hqrndseed(seed1, seed2, state)
                Dim UseDistribution As Integer = Distribution
                ' A NewDistribution of 1 or more overrides the stored code for this draw only; the
                ' stored code is not changed.
                If (NewDistribution >= 1) Then
                    UseDistribution = NewDistribution
                End If
                Dim const1 As Double
                Dim const2 As Double
                Dim w As Double
                Dim U As Double
                Dim V As Double
                Select Case UseDistribution
                    Case 1 ' uniform distribution -1 to 1
                        U = hqrnduniformr(state)
                        NewRandomNumber = 2 * (U - 0.5)
                    Case 2 ' randam-sign distribution: either positive or negative; sqrt(power) remains stable
                        U = hqrnduniformr(state)
                        ' The sine of a uniform angle lies in [−1, 1] and clusters near the ends
                        ' rather than spreading evenly.
                        NewRandomNumber = Math.Sin(2 * Math.PI * U)
                    Case 3 ' Bernouilli Distribution; +1 and -1 with probabilities of 50% each
                        U = hqrnduniformr(state)
                        If (U >= 0.5) Then
                            NewRandomNumber = 1.0
                        Else
                            NewRandomNumber = -1.0
                        End If
                    Case 4 ' student's t distribution
                        If (Me.mydof > 0) Then
                            V = hqrnduniformr(state)

                            ' The inverse t distribution at a uniform probability gives a
                            ' t-distributed value. CInt rounds the degrees of freedom to even, so
                            ' 2.5 becomes 2 and 3.5 becomes 4.
                            NewRandomNumber = invstudenttdistribution(CInt(Me.mydof), V)
                        Else ' Gaussian normal centered at 0
                            Dim D As Double
                            Dim E As Double
                            ' Marsaglia polar method: points are redrawn until they fall strictly
                            ' inside the unit circle and away from the origin. Each accepted point
                            ' then gives two normal values, const1 and const2.
                            Do
                                Do
                                    U = hqrnduniformr(state)
                                    V = hqrnduniformr(state)
                                    D = 2 * U - 1
                                    E = 2 * V - 1
                                    w = D * D + E * E
                                Loop While w >= 1 Or w <= 0.0
                                const1 = Math.Sqrt(-2 * Math.Log(w) / w) * D
                                const2 = Math.Sqrt(-2 * Math.Log(w) / w) * E
                                NewRandomNumber = const1
                                ' If const1 lies outside a limit, the draw falls back to const2.
                                ' For example, with upper limit 2, const1 = 2.5 and const2 = 0.7,
                                ' the result is 0.7.
                                If (UpperGaussianLimit > 0) Then
                                    If (const1 > UpperGaussianLimit) Then
                                        NewRandomNumber = const2
                                    End If
                                End If
                                If (LowerGaussianLimit > 0) Then
                                    If (const1 < -LowerGaussianLimit) Then
                                        NewRandomNumber = const2
                                    End If
                                End If
                                ' If the chosen value is still outside a limit, w is forced to 2
                                ' so the outer loop draws a new pair from the same generator
                                ' state.
                                If (UpperGaussianLimit > 0) Then
                                    If (NewRandomNumber > UpperGaussianLimit) Then
                                        w = 2.0
                                    End If
                                End If
                                If (LowerGaussianLimit > 0) Then
                                    If (NewRandomNumber < -LowerGaussianLimit) Then
                                        w = 2.0
                                    End If
                                End If
                            Loop While w >= 1 Or w <= 0.0
                        End If
                    Case Else
                        NewRandomNumber = 0.0
                End Select
                ' Appending a character after each draw, on every branch, is what moves the
                ' sequence forward; without it, repeated calls would return the same value.
                mySeed &= "q" ' changes seed for subsequent calls
                Return NewRandomNumber
            End Get
        End Property



    End Class


End Class
