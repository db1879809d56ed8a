/*
 * Holds the connection settings for one storage account: account name, key, endpoint suffix and
 * storage type.
 */
using SigningEnums;

namespace SigningModel
{
    public class StorageEntity
    {
        public int StorageId { get; set; }
        public string AccountName { get; set; }
        public string AccountKey { get; set; }
        public string EndpointSuffix { get; set; }
        public StorageType Type { get; set; }

        public StorageEntity()
        { }

        /// <summary>
        /// Leaves StorageId at 0 and Type at its default value, so set them separately when needed.
        /// </summary>
        public StorageEntity(string accountName, string accountKey, string endpointSuffix)
        {
            AccountName = accountName;
            AccountKey = accountKey;
            EndpointSuffix = endpointSuffix;
        }
    }
}
