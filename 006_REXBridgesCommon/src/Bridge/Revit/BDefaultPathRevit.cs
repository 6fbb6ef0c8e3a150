/*
 * Resolves file paths for a bridge family, in metric and imperial variants, under a Revit,
 * Bridges, Families folder of the common data location. The constructor builds both full paths
 * once. The getters pick the imperial or metric path by the units in use and append the extension
 * for the image, family, template or XML file.
 */
using REX.Bridges.Common.Extension;
using System.IO;

namespace REX.Bridges.Common.Bridge.Revit
{
  public struct BDefaultPathRevit
  {
    /// <summary>
    /// Built with null names, so both paths are null and the entry is empty.
    /// </summary>
    public static readonly BDefaultPathRevit Instance = new BDefaultPathRevit(null, null);

    private readonly string _metricPath, _imperialPath;
    public BDefaultPathRevit(string metricPath, string imperialPath)
    {
      var folder = REX.Bridges.Common.Extension.BEnvironment.ThisEnvironment.GetCommonDataLocation(true, false);
      var folderDevelop = "q:\\exe\\Data";
      // When this fixed local folder exists, it replaces the common data location as the root.
      if (Directory.Exists(folderDevelop))
        folder = folderDevelop;

      folder = Path.Combine(folder, "Revit");
      folder = Path.Combine(folder, "Bridges");
      folder = Path.Combine(folder, "Families");
      // A null name leaves the path null.
      this._metricPath = metricPath == null ? null : Path.Combine(folder, metricPath);
      this._imperialPath = imperialPath == null ? null : Path.Combine(folder, imperialPath);
    }

    public string GetImage(BBridge bridge)
    {
      var pathPre = GetImagePre(bridge);
      var path = pathPre + ".png";
      var pathResult = path;
      // Extensions are tried in the order png, jpg, jpeg, bmp, gif, and the first file that exists
      // is returned.
      if (File.Exists(pathResult))
        return pathResult;

      pathResult = pathPre + ".jpg";
      if (File.Exists(pathResult))
        return pathResult;

      pathResult = pathPre + ".jpeg";
      if (File.Exists(pathResult))
        return pathResult;

      pathResult = pathPre + ".bmp";
      if (File.Exists(pathResult))
        return pathResult;

      pathResult = pathPre + ".gif";
      if (File.Exists(pathResult))
        return pathResult;

      // If no file exists, the png path is returned anyway, so callers must check that the file
      // exists.
      return path;
    }

    public string GetFamily(BBridge bridge)
    {
      var get = GetFamilyPre(bridge);
      // With a null path the concatenation yields just ".rfa", because C# treats a null string as
      // empty when concatenating.
      var path = get + ".rfa";
      return path;
    }

    public string GetFamilyTemplate(BExtension extension)
    {
      var get = GetFamilyTemplatePre(extension);
      var path = get + ".rft";
      return path;
    }

    string GetFamilyTemplatePre(REX.Bridges.Common.Extension.BExtension extension)
    {
      // The bridge's units decide when a bridge is attached; otherwise the extension's length
      // units do.
      var imperial = (extension.Bridge != null) ? extension.Bridge.IsImperial : extension.UnitsBridge.IsImperialLength;
      var path = imperial ? this.ImperialPath : this.MetricPath;
      return path;
    }

    string GetImagePre(BBridge bridge)
    {
      var imperial = bridge.IsImperial;
      var path = imperial ? this.ImperialPath : this.MetricPath;
      return path;
    }

    string GetFamilyPre(BBridge bridge)
    {
      var imperial = bridge.IsImperial;
      var path = imperial ? this.ImperialPath : this.MetricPath;
      return path;
    }

    public string GetXml(BBridge bridge)
    {
      var get = GetFamilyPre(bridge);
      var path = get + ".xml";
      return path;
    }

    /// <summary>
    /// Empty when either path is null or empty; the constructor leaves a path null when its name is
    /// null.
    /// </summary>
    public bool IsEmpty { get { return string.IsNullOrEmpty(this._imperialPath) || string.IsNullOrEmpty(this._metricPath); } }

    public override string ToString()
    {
      var result = "Empty";
      if (!this.IsEmpty)
        result = this.MetricPath + " / " + this.ImperialPath;

      return result;
    }


    public string MetricPath { get { return _metricPath; } }

    public string ImperialPath { get { return _imperialPath; } }
  }
}
