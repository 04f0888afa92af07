' Defines a callback signature for reporting status text and progress-bar value and maximum.
Option Explicit On
Option Strict On

Imports Measurement

Public Delegate Sub ToolStripDelegate(ToolStripStatusLabelText As String, ProgressBarValue As Integer, ProgressBarMax As Integer)
