Imports System.ComponentModel

''' <summary>
''' The main component of FutureRuns, this class represents a fluid component of the production system.
''' Wells are also nodes in the system, forming the leaves of the network treee.
''' Multiple networks may be built off a node
''' </summary>
Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI, IEntityWithPrimaryDiagram


End Class
