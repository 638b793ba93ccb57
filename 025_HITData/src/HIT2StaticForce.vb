Imports System.Runtime.Serialization.Formatters.Binary
Imports SellaVia.Measurement
Imports HIT.Contract
