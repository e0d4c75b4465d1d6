namespace DordeRen.Properties
{
  using System.Drawing;
  using System.Resources;

  /// <summary>
  /// Strongly typed access to the images in Resources.resx
  /// </summary>
  internal static class Resources
  {
    static ResourceManager resourceMan;

    internal static ResourceManager ResourceManager
    {
      get
      {
        if (resourceMan == null)
        {
          resourceMan = new ResourceManager("DordeRen.Properties.Resources", typeof(Resources).Assembly);
        }
        return resourceMan;
      }
    }

    internal static Bitmap tx { get { return (Bitmap)ResourceManager.GetObject("tx"); } }
    internal static Bitmap rx { get { return (Bitmap)ResourceManager.GetObject("rx"); } }
    internal static Bitmap err { get { return (Bitmap)ResourceManager.GetObject("err"); } }
    internal static Bitmap xx { get { return (Bitmap)ResourceManager.GetObject("xx"); } }
  }
}
