/*
 * Declares the serialization context kinds, the mapper contract that translates connection
 * elements between two steel connection contexts, and the result codes an export reports.
 */
namespace REX.Common.Steel.Connections
{
    public enum ESerializeContext
    {
        Connection = 1,
        Additional = 2
    }

    public interface IElementMapper
    {
        object[] MapElements(API.Steel.ESteelConnectionContext source, API.Steel.ESteelConnectionContext dest, object[] elements);
    }

    public enum EConnectionExportResult
    {
        Ok = 0,
        ObjectNotRexConnection = 1,
        FailedToLaunchModule = 2,
        FailedToReadConnection = 3,
        FailedToCreateConnection = 4,
        FailedToSetDataToConnection = 5,
        FailedToMapElements = 6
    }


}
