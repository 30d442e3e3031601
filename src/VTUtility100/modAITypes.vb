' Defines enumerations for AI model kind, binning method, measurement kind and signal direction,
' plus a structure holding one binning configuration. Initialize fills the structure with
' defaults, and SetValues copies every field from another instance. Both wrap their assignments in
' a handler that logs through modOTError and appends the captured native details to the stack
' trace.
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo

Public Class modAITypes

    Public Enum enuAIType
        enuNeuralNetwork = 0
        enuGeneticAlgorithm = 1
        enuFuzzyLogic = 2
        enuTradeScope = 3
    End Enum

    Public Enum enuBinningMethod
        enuEqualSamples = 0
        enuEqualSize = 1
        enuCustomBoundaries = 2
    End Enum

    ''' <summary>
    ''' The fields are plain Dim members, so a fresh instance starts with zeros and a Nothing
    ''' boundary string until Initialize or SetValues runs.
    ''' </summary>
    Public Structure TypeBinSettings
        Dim nBinningMethod As enuBinningMethod
        Dim nNumBinsSamples As Integer
        Dim fMinBin As Single
        Dim fMaxBin As Single
        Dim nNumBinsSize As Integer
        Dim sCustomBoundaries As String

        ''' <summary>
        ''' Fills both bin counts and the range as well as the chosen method, so every field holds a
        ''' value whatever nBinningMethod is later set to.
        ''' </summary>
        Public Sub Initialize()
            Const DEFAULT_BINNING_METHOD As enuBinningMethod = enuBinningMethod.enuEqualSamples
            Const DEFAULT_NUM_BINS_SIZE As Integer = 5
            Const DEFAULT_NUM_BINS_SAMPLES As Integer = 5
            Const DEFAULT_MIN_BIN As Single = 0
            Const DEFAULT_MAX_BIN As Single = 100
            Const DEFAULT_CUSTOM_BOUNDARIES As String = "20, 50, 80"

            Dim sNativeInfo As String = String.Empty
            Try
                nBinningMethod = DEFAULT_BINNING_METHOD
                nNumBinsSamples = DEFAULT_NUM_BINS_SAMPLES
                fMinBin = DEFAULT_MIN_BIN
                fMaxBin = DEFAULT_MAX_BIN
                nNumBinsSize = DEFAULT_NUM_BINS_SIZE
                sCustomBoundaries = DEFAULT_CUSTOM_BOUNDARIES
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Sub

        ''' <summary>
        ''' Because tBinSettings is a structure passed ByVal, this copies from a snapshot of the
        ''' caller's value.
        ''' </summary>
        Public Sub SetValues(ByVal tBinSettings As modAITypes.TypeBinSettings)
            Dim sNativeInfo As String = String.Empty
            Try
                nBinningMethod = tBinSettings.nBinningMethod
                nNumBinsSamples = tBinSettings.nNumBinsSamples
                fMinBin = tBinSettings.fMinBin
                fMaxBin = tBinSettings.fMaxBin
                nNumBinsSize = tBinSettings.nNumBinsSize
                sCustomBoundaries = tBinSettings.sCustomBoundaries
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Sub

    End Structure

    ''' <summary>
    ''' Numbering starts at 1, so a zero-initialized variable of this type matches no member.
    ''' </summary>
    Enum enuAIMeasurementType
        enuBinary = 1
        enuTrinary = 2
        enuContinuous = 3
        enuSystemMeas = 4
    End Enum

    Enum enuAISignalType
        'Changing under penalty of DeAth!!! Compare Me !That would be bad !!!!
        enuBoth = 0
        ''' <summary>
        ''' enuBoth is 0, so an unassigned variable of this type reads as enuBoth.
        ''' </summary>
        enuLong = 1
        enuShort = 2
    End Enum

End Class
