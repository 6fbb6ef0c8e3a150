/*
 * Builds a Revit family converter from the command data, then hands it with the application and
 * context to a model synchronizer and an elements actualizer, keeping all three in public fields.
 */
namespace App.FamilySync
{
	internal class FamilySyncCommand
	{
		public REX.ContentGenerator.Converters.RVTFamilyConverter FamilyConverter;

		public FamilyUpdate.ModelSynchronizer ContentUpdater;

		public REX.ModelSynch.Rvt.SynRevitElementsActualizer ElementsActualizer;

		public FamilySyncCommand()
		{
		}

		static FamilySyncCommand()
		{
		}

		public void RunSync(ref Autodesk.Revit.ApplicationServices.Application application, ref object commandData, ref object context)
		{
			// The cast throws InvalidCastException when commandData is not ExternalCommandData.
			Autodesk.Revit.UI.ExternalCommandData externalCommandData = (Autodesk.Revit.UI.ExternalCommandData)commandData;
			// Must be created first, because both following constructors take this field by
			// reference.
			FamilyConverter = new REX.ContentGenerator.Converters.RVTFamilyConverter((Autodesk.Revit.UI.ExternalCommandData)commandData, true);
			ContentUpdater = new FamilyUpdate.ModelSynchronizer(ref application, ref externalCommandData, ref FamilyConverter, ref context);
			ElementsActualizer = new REX.ModelSynch.Rvt.SynRevitElementsActualizer(ref application, ref externalCommandData, ref FamilyConverter);
		}
	}
}
