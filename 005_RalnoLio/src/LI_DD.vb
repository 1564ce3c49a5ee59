''' <summary>
''' Copies each stored DLS entry onto the DWB child of Mbox at the same index, setting its 底格 and
''' refreshing it through SetDi(False).
''' </summary>
Public Class LI_DD
    Inherits Li_Pbox

    Private _Ds As DLS

    Public Sub New()
        Ds = New DLS
    End Sub

    Public Property Ds() As DLS
        Get
            Return _Ds
        End Get
        Set
            _Ds = Value
        End Set
    End Property

    Public Sub SetDS()
        ' A 3×4 grid gives 12, so only entries with Id 0 to 11 are applied.
        Dim i As Integer = L.行数 * L.列数
        For Each D In Ds.Item
            If D.Id < i Then
                Try
                    Dim W As DWB = CType(Mbox.Children(D.Id), DWB)
                    W.M.底格 = D.Ds
                    W.SetDi(False)
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub



End Class
