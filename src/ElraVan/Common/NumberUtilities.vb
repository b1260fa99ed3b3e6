Option Strict On
Option Explicit On

Namespace ElraVan.Common
	<System.Runtime.InteropServices.ComVisible(False)> _
	Friend Class NumberUtilities
		''' <summary>
		''' Erstellt eine neue Instanz der Klasse <see cref="NumberUtilities" />.
		''' </summary>
		''' <remarks>Da die Klasse nur statische Funktionen besitzt, wäre jede Instanzierung überflüssig.</remarks>
		Private Sub New()
		End Sub
		''' <summary>
		''' Gibt aufgrund eines Überladungs-Problemes in VB.NET der Gruppe 
		''' <see cref="System.Math.Max(System.Int32, System.Int32)" /> das höhere Element einer Gruppe zweier Instanzen eines Datentyps zurück.
		''' </summary>
		''' <param name="p_int1">Die erste Instanz des Datentyps Integer.</param>
		''' <param name="p_int2">Die zweite Instanz des Datentyps Integer.</param>
		''' <returns>Der größere der beiden Werte.</returns>
		''' <remarks>Wegen Problemen in VB.NET wird hier der Funktionsaufruf auf die richtige Funktion durchgesetzt.</remarks>
		<System.Obsolete("Use System.Math.Max")> _
		Public Overloads Shared Function Max( _
		  ByVal p_int1 As Integer, _
		  ByVal p_int2 As Integer _
		) As Integer
			Max = Math.Max(p_int1, p_int2)
		End Function ' Max ( Integer, Integer ) As Integer
		''' <summary>
		''' Gibt aufgrund eines Überladungs-Problemes in VB.NET der Gruppe 
		''' <see cref="System.Math.Min(System.Int32, System.Int32)" /> das niedrigere Element einer Gruppe 
		''' von zwei Instanzen des Integer-Datentyps zurück.
		''' </summary>
		''' <param name="p_int1">Die erste Instanz des Datentyps Integer.</param>
		''' <param name="p_int2">Die zweite Instanz des Datentyps Integer.</param>
		''' <returns>Der kleinere der beiden Werte.</returns>
		''' <remarks>Wegen Problemen in VB.NET wird hier der Funktionsaufruf auf die richtige Funktion durchgesetzt.</remarks>
		<System.Obsolete("Use System.Math.Min")> _
		Public Overloads Shared Function Min( _
		  ByVal p_int1 As Integer, _
		  ByVal p_int2 As Integer _
		) As Integer
			Min = Math.Min(p_int1, p_int2)
		End Function ' Min ( Integer, Integer ) As Integer
		''' <summary>
		''' Konvertiert einen String mit einer Gleitkommazahl in Notierung mit Komma nach VB.Net-üblich (punkt)
		''' in den Datentyp Double.
		''' </summary>
		''' <param name="p_strText">Der Text, der konvertiert werden soll.</param>
		''' <returns>Der konvertierte Text als Fließkommazahl, sofern es möglich war.</returns>
		Public Shared Function fVal( _
		  ByVal p_strText As String _
		) As Double
			' Val always reads a period as the decimal sign, whatever the culture, and stops at
			' the first character it cannot use. So "1.234,5" becomes "1.234.5" and yields 1.234.
			fVal = Val( _
			  Replace(p_strText, ",", ".") _
			)
		End Function ' fVal ( String ) As Double
		''' <summary>
		''' Konvertiert einen String, der der Byte-Spaltenförmigen Reihenfolge eines Adressfeldes mit bis zu 4 Byte (32 Bit) 
		''' entspricht in ein Integer-Zahlen-Äquivalent.
		''' </summary>
		''' <param name="p_strString">Der zu konvertierende String.</param>
		''' <returns>Der konvertierte Text als Integer.</returns>
		Public Shared Function ByteStringToLong( _
		  ByVal p_strString As String _
		) As Integer
			Dim _strHexString As New System.Text.StringBuilder
			Dim _bytCurrentByte As Integer

			' Encoding.Default uses the ANSI code page, so each character gives the byte that code
			' page assigns to it.
			For Each _bytCurrentByte In System.Text.Encoding.Default.GetBytes(p_strString)
				' Byte values run 0 to 255, so Hex gives one or two digits. Padding to two keeps
				' every byte at a fixed width, for example 10 becomes "0A".
				_strHexString.Append(Right("00" & Hex(_bytCurrentByte), 2)) 'Nur 2 Zeichen nehmen.
			Next _bytCurrentByte

			'Rückgabe des konvertierten Wertes inklusive Konvertierungsversuch in den Typ Integer.
			ByteStringToLong = Integer.Parse(_strHexString.ToString, Globalization.NumberStyles.AllowHexSpecifier)
		End Function ' ByteStringToLong ( String ) As Integer

		''' <summary>
		''' Konvertiert einen Integer-Wert in eine Byte-Reihenfolge mit der Byte-Spaltenförmigen
		''' Reihenfolge in ein Äquivalent, das als Equivalent für einen Byte-spaltenförmigen
		''' Feldreihen-String dient. Die Funktion erlaubt bis zu 4 Byte bzw. 32 Bit lange Zahlen,
		''' die in ein Byte-Feld umgewandelt werden, welches später als spaltenförmiger String verwendet
		''' wird.
		''' </summary>
		''' <param name="p_intNumber">Die zu konvertierende Zahl.</param>
		''' <param name="p_intStringLengthInBytes">Die Anzahl der Spalten (Bytes), auf die der Text mit Nullzeichen aufgefüllt werden soll.</param>
		''' <param name="p_intBitsPerByte">Die Anzahl der Bits die pro Byte verwendet werden soll.</param>
		''' <returns>Der konvertierte String</returns>
		Public Shared Function LongToBytestring( _
		  ByVal p_intNumber As Integer, _
		  ByVal p_intStringLengthInBytes As Integer, _
		  Optional ByVal p_intBitsPerByte As Integer = 8 _
		) As String
			Dim _intCurrentNumberBlock As Integer ' Die aktuell anliegende Zahl als Wert.
			Dim _idxBuilderLowerBound As Integer ' Die letzte Position des StringBuilderStrings.
			Dim _strReturnString As New System.Text.StringBuilder ' Der String Builder

			' Basis aus der Anzahl der Bits pro Byte berechnen.
			p_intBitsPerByte = CType(2 ^ p_intBitsPerByte, Int32)

			' Laufindex ist 1-basiert (VB.NET)
			_idxBuilderLowerBound = 1

			' For zero or a negative number this loop does not run, so the result holds only the
			' Chr(0) padding.
			While p_intNumber > 0
				' Nur die eigenen Ziffern der Zahl wählen und nicht über den Wertebereich beanspruchen
				_intCurrentNumberBlock = p_intNumber Mod p_intBitsPerByte

				' Konvertiertes Zeichen einfügen
				_strReturnString.Insert(0, Chr(_intCurrentNumberBlock)) 'am Anfang einfügen

				' Zählvariable erhöhen.
				_idxBuilderLowerBound = _idxBuilderLowerBound + 1

				' Zahl um eine Stelle verschieben
				p_intNumber = CInt(Math.Floor(p_intNumber / p_intBitsPerByte))
			End While

			' The counter started at 1 and went up once per digit, so padding stops at
			' p_intStringLengthInBytes characters. A number needing more digits is never cut, so
			' the result is then longer than asked.
			While _idxBuilderLowerBound <= p_intStringLengthInBytes
				_strReturnString.Insert(0, Chr(0)) 'am Anfang einfügen
				_idxBuilderLowerBound = _idxBuilderLowerBound + 1
			End While

			Return _strReturnString.ToString
		End Function ' LongToBytestring ( Int32, Int32, Optional Int32 ) As String

		''' <summary>
		''' Konvertiert N-Bit Byte-Quelltext in einen Integer.
		''' </summary>
		''' <param name="p_strByteString">Die zu konvertierende Zahl.</param>
		''' <param name="p_intBitsPerByte">Die Anzahl der Bits die pro Byte verwendet werden soll.</param>
		''' <returns>Die konvertierte Zahl.</returns>
		Public Shared Function NBitByteStringToLong( _
		  ByVal p_strByteString As String, _
		  Optional ByVal p_intBitsPerByte As Integer = 8 _
		) As Integer
			Dim _intReturnValue As Integer = 0

			For _intCurrentDigit As Integer = 1 To Len(p_strByteString)
				' Each character is one base-2^bits digit, most significant first; for example
				' Chr(1) & Chr(2) with 8 bits gives 1 * 256 + 2 = 258. The product is a Double,
				' and CInt throws an OverflowException once the total passes the Integer range.
				_intReturnValue = CInt(_intReturnValue * (2 ^ p_intBitsPerByte) + Asc(Mid$(p_strByteString, _intCurrentDigit, 1)))
			Next _intCurrentDigit

			NBitByteStringToLong = _intReturnValue
		End Function
	End Class
End Namespace
