/*
 * Gives access to the ResourceDll.Resource resource set embedded in this assembly through one
 * shared ResourceManager.
 */
namespace ResourceDll
{
    /// <summary>
    /// 资源文件 Resource.resx
    /// </summary>
    internal class Resource
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The manager is created on first use and then reused.
                if (resourceMan == null)
                {
                    resourceMan = new System.Resources.ResourceManager("ResourceDll.Resource", typeof(Resource).Assembly);
                }
                return resourceMan;
            }
        }
    }
}
