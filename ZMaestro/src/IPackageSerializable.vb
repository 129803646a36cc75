Imports System.Runtime.Serialization.Formatters
Imports System.IO.Packaging

''' <summary>
''' An interface for serializing something to or from a Z-Maestro Package
''' </summary>
Public Interface IPackageSerializable
    ''' <summary>
    ''' Counterpart of SaveToPackage; both work on a System.IO.Packaging Package the caller passes
    ''' in.
    ''' </summary>
    Sub LoadFromPackage(ByVal package As Package) 'Load data from a Music Sequence File
    Sub SaveToPackage(ByVal package As Package) 'Save data to a Music sequence file
End Interface
