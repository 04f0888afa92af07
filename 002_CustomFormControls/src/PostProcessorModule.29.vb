Imports System.Math
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SequenceCall
Imports Agilent.SA.Vsa.VariableControl
Imports Agilent.SA.Vsa.FunctionDef
Imports Microsoft.VisualBasic

Partial Public Module PostProcessorModule

End Module
