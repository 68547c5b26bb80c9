using Newtonsoft.Json;

namespace FENLALIO
{
    /// <summary>JSON text of a request object, as the cloud services read it.</summary>
    public static class JsonHelper
    {
        public static string SerializeObject(object value)
        {
            return JsonConvert.SerializeObject(value);
        }
    }
}
