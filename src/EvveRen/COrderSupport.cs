/*
 * Keeps what a broker supports in three in-memory tables: order types per symbol type, accounts
 * with their money figures, and easy-to-borrow symbols per symbol type. Each add first removes any
 * entry with the same key, so a key holds one entry and a re-added entry moves to the end of its
 * list, which changes its index. The by-index getters count through these lists in the order
 * entries were added. A symbol type or account that was never added reads as unsupported, with
 * false or zero results, and does not raise an error.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DravoNo;
using OrderType = DravoNo.IOrder.enuOrderType;
using OrderAction = DravoNo.IOrder.enuOrderAction;
using OrderClass = DravoNo.IOrder.enuOrderClass;
using TimeInForce = DravoNo.IOrder.enuTimeInForce;

namespace EvveRen
{
    /// <summary>
    /// What a broker accepts: per symbol type the order types, and per order type the actions,
    /// routes and times in force; the accounts with their margin and equity; the symbols that are
    /// easy to borrow for short sales.
    /// </summary>
    public class COrderSupport : IOrderSupport
    {
        /// <summary>
        /// One order type's allowed actions, routes and times in force, plus its time-trigger flag;
        /// AddOrderTypeSupport turns null arrays into empty ones, so later Contains, Any and Clone
        /// calls never meet null.
        /// </summary>
        private class COrderTypeSupport
        {
            public OrderType nOrderType;
            public OrderAction[] anOrderActions;
            public string[] asOrderRoutes;
            public TimeInForce[] anOrderTIFs;
            public bool bAllowTimeTrigger;
        }

        /// <summary>
        /// The figures of one account; GetAccountSupportByIndex copies them out field by field.
        /// </summary>
        private class CAccountSupport
        {
            public double dMargin, dCurrentEquity, dCurrentBuyingPower, dStartingBalance, dAllocated;
        }

        /// <summary>
        /// For each symbol type, its order types in the order they were added; GetOrderType and
        /// GetOrderTypeSupportByIndex index into this list.
        /// </summary>
        private readonly Dictionary<enuSymbolType, List<COrderTypeSupport>> mcolOrderTypes = new Dictionary<enuSymbolType, List<COrderTypeSupport>>();
        /// <summary>
        /// A list of pairs rather than a dictionary, so accounts keep their order and can be read
        /// by index; names are matched ignoring case.
        /// </summary>
        private readonly List<KeyValuePair<string, CAccountSupport>> mcolAccounts = new List<KeyValuePair<string, CAccountSupport>>();
        /// <summary>
        /// The sets are built with a case-insensitive comparer, so "msft" matches "MSFT".
        /// </summary>
        private readonly Dictionary<enuSymbolType, HashSet<string>> mcolEasyToBorrow = new Dictionary<enuSymbolType, HashSet<string>>();

        public string Broker { get; set; }
        public string DefaultRoute { get; set; }
        public bool PaperBased { get; set; }
        public bool AllorNone { get; set; }
        public float MaxLeverage { get; set; }

        public void AddAccountSupport(string sAccountName, double dMargin, double dCurrentEquity, double dCurrentBuyingPower, double dStartingBalance, double dAllocated)
        {
            // Removing first makes a re-add replace the entry: adding "IB1" and then "ib1" leaves
            // one entry, named "ib1", at the end of the list.
            RemoveAccountSupport(sAccountName);
            mcolAccounts.Add(new KeyValuePair<string, CAccountSupport>(sAccountName, new CAccountSupport
            {
                dMargin = dMargin, dCurrentEquity = dCurrentEquity, dCurrentBuyingPower = dCurrentBuyingPower,
                dStartingBalance = dStartingBalance, dAllocated = dAllocated
            }));
        }

        public void RemoveAccountSupport(string sAccountName)
        {
            mcolAccounts.RemoveAll(a => string.Equals(a.Key, sAccountName, StringComparison.OrdinalIgnoreCase));
        }

        public string GetAccountName(int nIndex)
        {
            // An index outside 0 to NumSupportedAccounts - 1 throws ArgumentOutOfRangeException.
            return mcolAccounts[nIndex].Key;
        }

        public int GetAccountNames(ref string[] asAccountNames)
        {
            // The caller's array is replaced by a new one, and the count is returned as well.
            asAccountNames = mcolAccounts.Select(a => a.Key).ToArray();
            return asAccountNames.Length;
        }

        public void GetAccountSupport(string sAccountName, ref double dMargin, ref double dCurrentEquity, ref double dCurrentBuyingPower, ref double dStartingBalance, ref double dAllocated)
        {
            int nIndex = mcolAccounts.FindIndex(a => string.Equals(a.Key, sAccountName, StringComparison.OrdinalIgnoreCase));
            // An unknown name leaves every ref argument as the caller passed it, so callers should
            // set defaults first.
            if (nIndex >= 0)
                GetAccountSupportByIndex(nIndex, ref dMargin, ref dCurrentEquity, ref dCurrentBuyingPower, ref dStartingBalance, ref dAllocated);
        }

        public void GetAccountSupportByIndex(int nIndex, ref double dMargin, ref double dCurrentEquity, ref double dCurrentBuyingPower, ref double dStartingBalance, ref double dAllocated)
        {
            CAccountSupport oAccount = mcolAccounts[nIndex].Value;
            dMargin = oAccount.dMargin;
            dCurrentEquity = oAccount.dCurrentEquity;
            dCurrentBuyingPower = oAccount.dCurrentBuyingPower;
            dStartingBalance = oAccount.dStartingBalance;
            dAllocated = oAccount.dAllocated;
        }

        public bool IsAccountSupported(string sAccountName)
        {
            return mcolAccounts.Any(a => string.Equals(a.Key, sAccountName, StringComparison.OrdinalIgnoreCase));
        }

        public int NumSupportedAccounts
        {
            get { return mcolAccounts.Count; }
        }

        public void AddToEasyToBorrowList(List<string> listSymbols, enuSymbolType nSymbolType)
        {
            HashSet<string> colSymbols;
            if (!mcolEasyToBorrow.TryGetValue(nSymbolType, out colSymbols))
            {
                colSymbols = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                mcolEasyToBorrow.Add(nSymbolType, colSymbols);
            }
            // UnionWith skips symbols already in the set; a null list throws
            // ArgumentNullException.
            colSymbols.UnionWith(listSymbols);
        }

        public bool IsEasyToBorrow(string sSymbol, enuSymbolType nSymbolType)
        {
            HashSet<string> colSymbols;
            // A symbol type with no list reads as not easy to borrow.
            return mcolEasyToBorrow.TryGetValue(nSymbolType, out colSymbols) && colSymbols.Contains(sSymbol);
        }

        public void AddOrderTypeSupport(enuSymbolType nSymbolType, OrderType nOrderType, OrderAction[] anOrderActions, string[] asOrderRoutes, TimeInForce[] anOrderTIFs, bool bAllowTimeTrigger)
        {
            List<COrderTypeSupport> colTypes;
            if (!mcolOrderTypes.TryGetValue(nSymbolType, out colTypes))
            {
                colTypes = new List<COrderTypeSupport>();
                mcolOrderTypes.Add(nSymbolType, colTypes);
            }
            // At most one entry exists per order type; replacing it moves it to the end, so its
            // index shifts.
            colTypes.RemoveAll(t => t.nOrderType == nOrderType);
            colTypes.Add(new COrderTypeSupport
            {
                nOrderType = nOrderType,
                anOrderActions = anOrderActions ?? new OrderAction[0],
                asOrderRoutes = asOrderRoutes ?? new string[0],
                anOrderTIFs = anOrderTIFs ?? new TimeInForce[0],
                bAllowTimeTrigger = bAllowTimeTrigger
            });
        }

        public void RemoveOrderTypeSupport(enuSymbolType nSymbolType, OrderType nOrderType)
        {
            List<COrderTypeSupport> colTypes;
            // An unknown symbol type is ignored. An emptied list stays in the dictionary but
            // counts as zero types.
            if (mcolOrderTypes.TryGetValue(nSymbolType, out colTypes))
                colTypes.RemoveAll(t => t.nOrderType == nOrderType);
        }

        private COrderTypeSupport Find(enuSymbolType nSymbolType, OrderType nOrderType)
        {
            List<COrderTypeSupport> colTypes;
            if (!mcolOrderTypes.TryGetValue(nSymbolType, out colTypes))
                return null;
            // At most one entry can match, because AddOrderTypeSupport removes older entries
            // first.
            return colTypes.FirstOrDefault(t => t.nOrderType == nOrderType);
        }

        private List<COrderTypeSupport> Types(enuSymbolType nSymbolType)
        {
            List<COrderTypeSupport> colTypes;
            // An unknown symbol type yields a fresh empty list that is not stored, so counts come
            // out zero and indexing throws.
            return mcolOrderTypes.TryGetValue(nSymbolType, out colTypes) ? colTypes : new List<COrderTypeSupport>();
        }

        public bool IsOrderTypeSupported(enuSymbolType nSymbolType, OrderType nOrderType)
        {
            return Find(nSymbolType, nOrderType) != null;
        }

        public bool IsOrderActionSupported(enuSymbolType nSymbolType, OrderType nOrderType, OrderAction nOrderAction)
        {
            COrderTypeSupport oType = Find(nSymbolType, nOrderType);
            return oType != null && oType.anOrderActions.Contains(nOrderAction);
        }

        /// <summary>An empty route is the broker's default route, which every supported type takes.</summary>
        public bool IsOrderRouteSupported(enuSymbolType nSymbolType, OrderType nOrderType, string sOrderRoute)
        {
            COrderTypeSupport oType = Find(nSymbolType, nOrderType);
            if (oType == null)
                return false;
            // An empty route, or the DefaultRoute property compared ignoring case, is accepted
            // even when it is not in the type's route list.
            if (string.IsNullOrEmpty(sOrderRoute) || string.Equals(sOrderRoute, DefaultRoute, StringComparison.OrdinalIgnoreCase))
                return true;
            // Any other route must appear in the route list, compared ignoring case.
            return oType.asOrderRoutes.Any(r => string.Equals(r, sOrderRoute, StringComparison.OrdinalIgnoreCase));
        }

        public bool IsOrderTIFSupported(enuSymbolType nSymbolType, OrderType nOrderType, TimeInForce nOrderTIF)
        {
            COrderTypeSupport oType = Find(nSymbolType, nOrderType);
            return oType != null && oType.anOrderTIFs.Contains(nOrderTIF);
        }

        public bool IsTimeTriggerSupported(enuSymbolType nSymbolType, OrderType nOrderType)
        {
            COrderTypeSupport oType = Find(nSymbolType, nOrderType);
            return oType != null && oType.bAllowTimeTrigger;
        }

        /// <summary>A condition is of the option type when one of its orders trades an option class.</summary>
        public bool IsOptionTypeCondition(enuSymbolType nSymbolType, ITradeCondition oCondition)
        {
            // The option symbol type alone is enough; otherwise the orders are scanned, so a stock
            // symbol type with a put order still returns true.
            if (nSymbolType == enuSymbolType.enuSymbolTypeOption)
                return true;
            foreach (ITradePlanOrder oOrder in oCondition.Orders())
            {
                switch (oOrder.OrderClass)
                {
                    case OrderClass.enuCall:
                    case OrderClass.enuPut:
                    case OrderClass.enuSpread:
                    case OrderClass.ocOption:
                        return true;
                }
            }
            return false;
        }

        public OrderType GetOrderType(enuSymbolType nSymbolType, int nIndex)
        {
            // The index counts through the symbol type's order types in the order they were added;
            // a bad index, or a symbol type with no types, throws.
            return Types(nSymbolType)[nIndex].nOrderType;
        }

        public int GetOrderTypes(enuSymbolType nSymbolType, ref OrderType[] anOrderTypes)
        {
            anOrderTypes = Types(nSymbolType).Select(t => t.nOrderType).ToArray();
            return anOrderTypes.Length;
        }

        public void GetOrderTypeSupport(enuSymbolType nSymbolType, OrderType nOrderType, ref OrderAction[] anOrderActions, ref string[] asOrderRoutes, ref TimeInForce[] anOrderTIFs, ref bool bAllowTimeTrigger)
        {
            COrderTypeSupport oType = Find(nSymbolType, nOrderType);
            if (oType == null)
                return;
            // The stored arrays are cloned so callers cannot change them; an unsupported type
            // leaves the ref arguments unchanged.
            anOrderActions = (OrderAction[])oType.anOrderActions.Clone();
            asOrderRoutes = (string[])oType.asOrderRoutes.Clone();
            anOrderTIFs = (TimeInForce[])oType.anOrderTIFs.Clone();
            bAllowTimeTrigger = oType.bAllowTimeTrigger;
        }

        public void GetOrderTypeSupportByIndex(enuSymbolType nSymbolType, int nIndex, ref OrderAction[] anOrderActions, ref string[] asOrderRoutes, ref TimeInForce[] anOrderTIFs, ref bool bAllowTimeTrigger)
        {
            // GetOrderType throws on a bad index before any lookup is made.
            GetOrderTypeSupport(nSymbolType, GetOrderType(nSymbolType, nIndex), ref anOrderActions, ref asOrderRoutes, ref anOrderTIFs, ref bAllowTimeTrigger);
        }

        public bool SymbolTypeSupported(enuSymbolType nSymbolType)
        {
            // True only while at least one order type remains; removing a symbol type's last type
            // makes this false.
            return Types(nSymbolType).Count > 0;
        }

        public int this[enuSymbolType nSymbolType]
        {
            // The number of order types listed for the symbol type, with 0 for one never added.
            get { return Types(nSymbolType).Count; }
        }
    }
}
