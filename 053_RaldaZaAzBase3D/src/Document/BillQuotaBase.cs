    /*
     * Holds the identity shared by bill and quota entries (id, code, name, unit and level id), set
     * once by a constructor and read-only afterwards. Subclasses supply IsBill and DeepClone, and
     * the protected copy constructor lets a subclass clone reuse these fields.
     */
    namespace RaldaZa.AzBase3D.Document
    {
        using RaldaZa.NetExtension;

        public abstract class BillQuotaBase : IDeepClone<BillQuotaBase>
        {
            private readonly int _id;
            private readonly string _itemCode;
            private readonly string _itemName;
            private readonly string _unit;
            private readonly string _levelId;

            public abstract bool IsBill { get; }

            public abstract BillQuotaBase DeepClone();

            public int ID { get { return this._id; } }

            public string ItemCode { get { return this._itemCode; } }

            public string ItemName { get { return this._itemName; } }

            public string Unit { get { return this._unit; } }

            public string LevelId { get { return this._levelId; } }

            protected BillQuotaBase(int id, string itemCode, string itemName, string unit, string levelId)
            {
                this._id = id;
                this._itemCode = itemCode;
                this._itemName = itemName;
                this._unit = unit;
                this._levelId = levelId;
            }

            /// <summary>
            /// Copies every identity field, so a subclass copy constructor only needs to copy its
            /// own state.
            /// </summary>
            protected BillQuotaBase(BillQuotaBase baseData)
            {
                this._id = baseData._id;
                this._itemCode = baseData._itemCode;
                this._itemName = baseData._itemName;
                this._unit = baseData._unit;
                this._levelId = baseData._levelId;
            }

            public override string ToString()
            {
                // Wraps the code in full-width parentheses, so code 0101 and name Earthwork give
                // "（0101）Earthwork".
                return string.Format("（{0}）{1}", _itemCode, _itemName);
            }
        }
    }
