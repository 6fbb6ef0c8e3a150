Imports REX.Common.Revit.Geometry

Namespace REX.DRevit2Robot
Partial Public Class clSectionProfileAnalyzer

	''' <summary>
	''' The element as the common geometry analysis sees a concrete, steel or wood member; Nothing
	''' for an element it does not recognise.
	''' </summary>
	Private Function getConcreteRexElement(ByVal Element As Autodesk.Revit.DB.Element) As REXElement
		Return ElementAnalyser().GetElemConcrete(Element)
	End Function

	Private Function getSteelRexElement(ByVal Element As Autodesk.Revit.DB.Element) As REXElement
		Return ElementAnalyser().GetElemSteel(Element)
	End Function

	Private Function getWoodRexElement(ByVal Element As Autodesk.Revit.DB.Element) As REXElement
		Return ElementAnalyser().GetElemWood(Element)
	End Function

	Private Function ElementAnalyser() As REXAnalyseElement
		Return New REXAnalyseElement(RevitSections.SectionLoader.ExternalCommandData)
	End Function

End Class
End Namespace
