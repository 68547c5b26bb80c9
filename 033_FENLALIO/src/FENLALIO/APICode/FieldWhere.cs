/*
 * Holds one filter condition: a field name, an integer condition code and a value, all set
 * together by the constructor and changeable afterwards.
 */
namespace FENLALIO.APICode
{
    class FieldWhere
    {
        public string FieldName { get; set; }

        public int ConditionalType { get; set; }


        public string FieldValue { get; set; }


        public FieldWhere(string fieldName, int conditionalType, string fieldValue)
        {
            this.FieldName = fieldName;
            this.ConditionalType = conditionalType;
            this.FieldValue = fieldValue;
        }

    }
}
