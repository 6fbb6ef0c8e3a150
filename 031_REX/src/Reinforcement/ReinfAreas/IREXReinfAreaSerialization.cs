using System.IO;
using System.Linq;

namespace REX.Reinforcement.ReinfAreas
{
  /// <summary>
  /// Service of serialization during loading and saving;
  /// </summary>
  public interface IREXReinfAreaSerialization
  {
    /// <summary>
    /// Importing from binary data.
    /// </summary>
    bool OnLoad(ref BinaryReader Data);
    /// <summary>
    /// Exporting to binary data;
    /// </summary>
    bool OnSave(ref BinaryWriter Data);
  }
}
