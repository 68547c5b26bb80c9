/*
 * Holds one product record as a data contract, with every property marked as a member so a
 * DataContract serializer reads and writes each one under its property name; the class is
 * internal, so only this assembly can use it.
 */
using System;
using System.Runtime.Serialization; 

namespace FENLALIO.Model.Json
{
    [DataContract]
    internal class tbPayProductSpecial
    {
        /// <summary>
        /// Not nullable, so a record that lacks this value deserializes as 0, not null.
        /// </summary>
        [DataMember]
        public int ProductsID { get; set; }
        [DataMember]
        public string ProductsCode { get; set; }
        [DataMember]
        public string ProductAlias { get; set; }
        [DataMember]
        public string ProductsName { get; set; }
        [DataMember]
        public string ContractSoftName { get; set; }
        [DataMember]
        public string ContractSoftRemark { get; set; }
        [DataMember]
        public string LicAlias { get; set; }
        [DataMember]
        public string LicId { get; set; }
        [DataMember]
        public string LicName { get; set; }
        /// <summary>
        /// Kept as text, not as a number, so no numeric check happens here.
        /// </summary>
        [DataMember]
        public string LimintClients { get; set; }
        /// <summary>
        /// Nullable, so a missing class ID stays null instead of becoming 0.
        /// </summary>
        [DataMember]
        public int? ProductsclassID { get; set; }
        [DataMember]
        public int? CustomerClassID { get; set; }
        [DataMember]
        public int? SolutionsclassID { get; set; }
        [DataMember]
        public int? OperationUserID { get; set; }
        [DataMember]
        public string Remark { get; set; }
        [DataMember]
        public DateTime? AddTime { get; set; }
        [DataMember]
        public DateTime? UpdateTime { get; set; }
        [DataMember]
        public Guid? Onlysign { get; set; }
        /// <summary>
        /// A plain bool, so it reads as false when the member is absent.
        /// </summary>
        [DataMember]
        public bool IsUse { get; set; }
    }
}
