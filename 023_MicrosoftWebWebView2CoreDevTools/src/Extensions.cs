/*
 * Wraps the DevTools Protocol "Extensions" domain for one CoreWebView2, so callers can load an
 * unpacked extension and read, set, remove or clear its storage items. Each method builds an
 * ExpandoObject whose property names become the JSON parameter names, serializes it with
 * System.Text.Json, and sends it through CallDevToolsProtocolMethodAsync. The two methods that
 * return data parse the JSON reply and take the value of its first top-level property. The methods
 * share only the stored CoreWebView2 and can be called in any order.
 */
using System;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Dynamic;
using System.Text.Json;

namespace Microsoft.Web.WebView2.Core.DevToolsProtocolExtension
{
    public class Extensions
    {
        private CoreWebView2 coreWebView2;

        public Extensions(CoreWebView2 coreWebView2)
        {
            this.coreWebView2 = coreWebView2;
        }

        public async Task<string> LoadUnpackedAsync(string path)
        {
            // The property name becomes the JSON key, so "path" must match the protocol's
            // parameter name exactly.
            dynamic pathObject = new ExpandoObject();
            pathObject.path = path;

            string pathObjectToJSON = JsonSerializer.Serialize(pathObject);

            using JsonDocument extensionIdDocument = JsonDocument.Parse(await coreWebView2.CallDevToolsProtocolMethodAsync("Extensions.loadUnpacked", pathObjectToJSON));
            // First() throws InvalidOperationException if the reply object has no properties; the
            // id is read from whichever property comes first.
            JsonProperty extensionIdProperty = extensionIdDocument.RootElement.EnumerateObject().First();

            return extensionIdProperty.Value.GetString();
        }

        public async Task<dynamic> GetStorageItemsAsync(string id, string storageArea, string[] keys=null)
        {
            dynamic getStorageItemObject = new ExpandoObject();
            getStorageItemObject.id = id;
            getStorageItemObject.storageArea = storageArea;

            // When keys is null the member is left off entirely, so the JSON carries no "keys"
            // field rather than "keys": null.
            if (keys != null)
            {
                getStorageItemObject.keys = keys;
            }

            string getStorageItemObjectToJSON = JsonSerializer.Serialize(getStorageItemObject);

            using JsonDocument storageJSONDocument = JsonDocument.Parse(await coreWebView2.CallDevToolsProtocolMethodAsync("Extensions.getStorageItems", getStorageItemObjectToJSON));
            JsonProperty storageJSONProperty = storageJSONDocument.RootElement.EnumerateObject().First();

            // The value is re-parsed from its text so the result outlives the disposed document;
            // Deserialize<object> yields a JsonElement, not a dictionary.
            return JsonSerializer.Deserialize<object>(storageJSONProperty.Value.ToString());
        }

        public async Task RemoveStorageItemsAsync(string id, string storageArea, string[] keys)
        {
            dynamic removeStorageItemObject = new ExpandoObject();
            removeStorageItemObject.id = id;
            removeStorageItemObject.storageArea = storageArea;
            removeStorageItemObject.keys = keys;

            string removeStorageItemObjectToJSON = JsonSerializer.Serialize(removeStorageItemObject);

            await coreWebView2.CallDevToolsProtocolMethodAsync("Extensions.removeStorageItems", removeStorageItemObjectToJSON);
        }

        public async Task ClearStorageItemsAsync(string id, string storageArea)
        {
            dynamic clearStorageItemObject = new ExpandoObject();
            clearStorageItemObject.id = id;
            clearStorageItemObject.storageArea = storageArea;

            string clearStorageItemObjectToJSON = JsonSerializer.Serialize(clearStorageItemObject);

            await coreWebView2.CallDevToolsProtocolMethodAsync("Extensions.clearStorageItems", clearStorageItemObjectToJSON);
        }

        public async Task SetStorageItemsAsync(string id, string storageArea, object values)
        {
            dynamic setStorageItemObject = new ExpandoObject();
            setStorageItemObject.id = id;
            setStorageItemObject.storageArea = storageArea;
            // Declared as object, values is serialized by its runtime type.
            setStorageItemObject.values = values;

            string setStorageItemObjectToJSON = JsonSerializer.Serialize(setStorageItemObject);

            await coreWebView2.CallDevToolsProtocolMethodAsync("Extensions.setStorageItems", setStorageItemObjectToJSON);
        }
    }
}
