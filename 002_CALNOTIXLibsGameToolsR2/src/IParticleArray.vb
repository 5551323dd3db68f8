' Declares a contract for a resizable set of particles returned as DirectX Vector3 arrays, with
' RandomizeParticles overloads that scatter every particle or a StartIndex/Count range, with or
' without a Single seed.
Imports Microsoft.DirectX

Public Interface IParticleArray


   ReadOnly Property NumberOfParticles() As Integer


    Sub SetParticleCount(ByVal Count As Integer, Optional ByVal PreserveExisting As Boolean = True)

    ''' <summary>
    ''' Provides randomaly scattered particles within a bounded space.
    ''' </summary>
    Sub RandomizeParticles( _
                        ByVal StartIndex As Integer, _
                        ByVal Count As Integer, _
                        ByVal RandomSeed As Single)


    Sub RandomizeParticles( _
                        ByVal StartIndex As Integer, _
                        ByVal Count As Integer)


    Sub RandomizeParticles(ByVal RandomSeed As Single)

    Sub RandomizeParticles()


    Function GetParticles() As Vector3()
    ''' <summary>
    ''' Takes the same StartIndex/Count pair as the ranged RandomizeParticles overloads.
    ''' </summary>
    Function GetParticles(ByVal StartIndex As Integer, ByVal Count As Integer) As Vector3()

End Interface
