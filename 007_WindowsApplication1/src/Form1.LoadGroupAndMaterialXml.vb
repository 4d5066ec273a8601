' Serializes the form's load groups, load cases and steel materials into XML through a
' caller-supplied XmlTextWriter. Each write function opens a wrapper element, writes one
' same-named child per table row, then closes the wrapper, so the caller must place the writer at
' the right parent before each call. Some values come from row columns, others are written as
' fixed values. strMatSteelType must be set before WriteMatSteel runs, because it supplies the
' type attribute for every material element.
Imports System.Xml
Imports System.Xml.XPath
Imports UnitsNet

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Value written as the xsi:type attribute of every MatSteel element; if it is Nothing, calling
    ''' ToString on it throws.
    ''' </summary>
    Public strMatSteelType As String

#Region "Write Section"

    Private Function WriteLoadGroup(ByRef xmlwriter As XmlTextWriter)

        xmlwriter.WriteStartElement("LoadGroup")
        ' Each row becomes its own inner LoadGroup element inside the outer wrapper.
        For Each objLoadGroup In dtLoadGroup.Rows
            xmlwriter.WriteStartElement("LoadGroup")
            xmlwriter.WriteAttributeString("xsi:type", "LoadGroupEC")
            xmlwriter.WriteElementString("Id", objLoadGroup("Id").ToString)
            xmlwriter.WriteElementString("Name", objLoadGroup("Name").ToString)
            xmlwriter.WriteElementString("Relation", objLoadGroup("Relation").ToString)
            xmlwriter.WriteElementString("GroupType", objLoadGroup("GroupType").ToString)
            xmlwriter.WriteElementString("GammaQ", objLoadGroup("GammaQ"))
            xmlwriter.WriteElementString("Dzeta", objLoadGroup("Dzeta"))
            xmlwriter.WriteElementString("GammaGInf", objLoadGroup("GammaGInf"))
            xmlwriter.WriteElementString("GammaGSup", objLoadGroup("GammaGSup"))

            ' The Psi factors are always zero here, whatever the row holds; the numbers are
            ' converted implicitly to the string the writer needs.
            xmlwriter.WriteElementString("Psi0", 0.0)
            xmlwriter.WriteElementString("Psi1", 0.0)
            xmlwriter.WriteElementString("Psi2", 0.0)

            xmlwriter.WriteEndElement()
        Next
        xmlwriter.WriteEndElement()

        ' Always returns True; a failure surfaces only as an exception.
        Return True
    End Function

    Private Function WriteCombiInput(ByRef xmlwriter As XmlTextWriter)

        xmlwriter.WriteStartElement("CombiInput")
        For Each objLoadCase In dtLoadCase.Rows
            xmlwriter.WriteStartElement("CombiInput")

            xmlwriter.WriteAttributeString("xsi:type", "CombiInputEC")
            xmlwriter.WriteElementString("Id", objLoadCase("Id").ToString)
            xmlwriter.WriteElementString("Name", objLoadCase("Name").ToString)

            xmlwriter.WriteStartElement("Items")

            ' The column holds comma-separated "caseId-multiplier" pairs, for example
            ' "3-1.35,5-1.5", which yields item 1 for case 3 with Coeff 1.35 and item 2 for case 5
            ' with Coeff 1.5.
            Dim arr() As String = objLoadCase("LoadMultiplierWithLcaseID").ToString.Split(",")
            ' Numbering restarts at 1 for every load case, so item Ids are unique only within one
            ' combination.
            Dim i As Integer = 1
            For Each item In arr
                Dim strCaseID As String = item.Split("-")(0)
                ' Every pair must contain a hyphen; an empty column or a pair without one makes
                ' index (1) throw.
                Dim strMultiplier As String = item.Split("-")(1)

                xmlwriter.WriteStartElement("CombiItem")
                xmlwriter.WriteElementString("Id", i)
                xmlwriter.WriteStartElement("LoadCase")
                xmlwriter.WriteElementString("TypeName", "LoadCase")
                xmlwriter.WriteElementString("Id", strCaseID)
                xmlwriter.WriteEndElement()
                xmlwriter.WriteElementString("Coeff", strMultiplier)
                xmlwriter.WriteEndElement()
                i += 1
            Next

            xmlwriter.WriteEndElement()

            xmlwriter.WriteElementString("Description", objLoadCase("Description").ToString)

            ' Every combination is tagged as linear ULS, regardless of the row.
            xmlwriter.WriteElementString("TypeCombiEC", "ULS")
            xmlwriter.WriteElementString("TypeCalculationCombi", "Linear")
            xmlwriter.WriteEndElement()

        Next
        xmlwriter.WriteEndElement()

        Return True
    End Function

    Private Function WriteMatSteel(ByRef xmlwriter As XmlTextWriter)
        xmlwriter.WriteStartElement("MatSteel")
        For Each objMat In dtMatSteel.Rows
            xmlwriter.WriteStartElement("MatSteel")

            xmlwriter.WriteAttributeString("xsi:type", strMatSteelType.ToString)
            xmlwriter.WriteElementString("Id", objMat("Id").ToString)
            xmlwriter.WriteElementString("Name", objMat("Name").ToString)
            xmlwriter.WriteElementString("LoadFromLibrary", "false")

            xmlwriter.WriteElementString("E", objMat("E").ToString)
            ' CDbl fails on an empty or non-numeric G, so the column must hold a number; zero is
            ' replaced by a fixed modulus.
            If CDbl(objMat("G").ToString) = 0 Then
                xmlwriter.WriteElementString("G", "80769230769.230774")
            Else
                xmlwriter.WriteElementString("G", objMat("G").ToString)
            End If

            xmlwriter.WriteElementString("Poisson", objMat("Poisson").ToString)
            xmlwriter.WriteElementString("UnitMass", objMat("UnitMass").ToString)
            xmlwriter.WriteElementString("SpecificHeat", objMat("SpecificHeat").ToString)
            ' Thermal expansion is a constant rather than a column value.
            xmlwriter.WriteElementString("ThermalExpansion", "1.2E-05")
            xmlwriter.WriteElementString("ThermalConductivity", objMat("ThermalConductivity").ToString)

            ' Lowercasing turns a Boolean's "True"/"False" text into the "true"/"false" form.
            xmlwriter.WriteElementString("IsDefaultMaterial", objMat("IsDefaultMaterial").ToString.ToLower)
            xmlwriter.WriteElementString("OrderInCode", objMat("OrderInCode").ToString)

            xmlwriter.WriteElementString("StateOfThermalExpansion", "None")
            xmlwriter.WriteElementString("StateOfThermalConductivity", "None")
            xmlwriter.WriteElementString("StateOfThermalSpecificHeat", "None")
            xmlwriter.WriteElementString("StateOfThermalStressStrain", "None")
            xmlwriter.WriteElementString("StateOfThermalStrain", "None")
            xmlwriter.WriteElementString("fy", objMat("fy").ToString)
            xmlwriter.WriteElementString("fu", objMat("fu").ToString)
            xmlwriter.WriteElementString("DiagramType", objMat("DiagramType").ToString)
            ' Both overstrength factors are fixed at 1.25 for every material.
            xmlwriter.WriteElementString("GammaOVfu", 1.25)
            xmlwriter.WriteElementString("GammaOVfy", 1.25)

            xmlwriter.WriteEndElement()
        Next
        xmlwriter.WriteEndElement()

        Return True
    End Function


#End Region
End Class
