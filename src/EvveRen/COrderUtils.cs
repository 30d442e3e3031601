using System;
using System.Collections.Generic;
using DravoNo;
using OrderType = DravoNo.IOrder.enuOrderType;
using OrderEvent = DravoNo.IOrder.enuOrderEvent;
using OrderAction = DravoNo.IOrder.enuOrderAction;
using TimeInForce = DravoNo.IOrder.enuTimeInForce;
using OffsetUnit = DravoNo.IOrder.enuOffsetUnit;
using OffsetDirection = DravoNo.IOrder.enuOffsetDirection;

namespace EvveRen
{
    /// <summary>
    /// Order helpers of the brokerage: what kind of price an order type carries, prices from a
    /// trade plan order's offsets, and the names of order values as the user sees them.
    /// </summary>
    public static class COrderUtils
    {
        /// <summary>The route of an order that names none: the broker's own choice.</summary>
        public const string DefaultRoute = "Default";

        /// <summary>The average true range periods of an ATR offset that names none.</summary>
        public const int DefaultATRPeriods = 14;

        /// <summary>The quantity an order box falls back to (shares).</summary>
        public const int DefaultQuantity = 100;

        /// <summary>Order types that carry a limit price.</summary>
        public static bool IsLimitOrder(OrderType nOrderType)
        {
            switch (nOrderType)
            {
                case OrderType.enuLimit:
                case OrderType.enuLimitClose:
                case OrderType.enuLimitOpen:
                case OrderType.enuLimitTTO:
                case OrderType.enuStopLimit:
                case OrderType.enuStopLimitTTO:
                case OrderType.enuLimitStop:
                case OrderType.enuCondOrdLimit:
                    return true;
            }
            return false;
        }

        /// <summary>Order types that carry a stop (trigger) price.</summary>
        public static bool IsStopOrder(OrderType nOrderType)
        {
            switch (nOrderType)
            {
                case OrderType.enuStopMarket:
                case OrderType.enuStopLimit:
                case OrderType.enuStopTTO:
                case OrderType.enuStopLimitTTO:
                case OrderType.enuLimitStop:
                case OrderType.ORD_FORCESTOP:
                case OrderType.StopOnClose:
                    return true;
            }
            return false;
        }

        /// <summary>Order types whose price trails the market by an offset.</summary>
        public static bool IsTrailingOrder(OrderType nOrderType)
        {
            switch (nOrderType)
            {
                case OrderType.enuLimitTrail:
                case OrderType.enuMarketTrail:
                case OrderType.enuStopTrail:
                case OrderType.enuTrailingStop:
                    return true;
            }
            return false;
        }

        /// <summary>Orders whose price can be moved while they are live.</summary>
        public static bool IsAdjustable(OrderType nOrderType)
        {
            return IsLimitOrder(nOrderType) || IsStopOrder(nOrderType) || IsTrailingOrder(nOrderType);
        }

        /// <summary>Whether an order in this state is still working at the broker.</summary>
        public static bool IsOrderLive(OrderEvent nOrderEvent)
        {
            switch (nOrderEvent)
            {
                case OrderEvent.enuOrderAcknowleged:
                case OrderEvent.enuOrderLive:
                case OrderEvent.enuOrderEnter:
                case OrderEvent.enuOrderPriceUpdate:
                case OrderEvent.enuOrderCancelRejected:
                case OrderEvent.enuOrderReplacePlaced:
                case OrderEvent.enuOrderReplaceRejected:
                case OrderEvent.enuOrderExecuting:
                case OrderEvent.enuOrderSubmitted:
                case OrderEvent.enuOrderPendingCancel:
                case OrderEvent.enuReinstatedOrder:
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Whether the condition's orders take their price from the condition's virtual level
        /// (a stop or limit offset in the virtual-level unit): such orders are placed when the
        /// condition's level is known, not when it triggers.
        /// </summary>
        public static bool HasVirtualDependent(ITradeCondition oCondition)
        {
            foreach (ITradePlanOrder oOrder in oCondition.Orders())
            {
                if (IsStopOrder(oOrder.OrderType) && oOrder.StopOffsetUnit == OffsetUnit.enuOffsetVirtualLevel)
                    return true;
                if (IsLimitOrder(oOrder.OrderType) && oOrder.LimitOffsetUnit == OffsetUnit.enuOffsetVirtualLevel)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Whether the condition has an order of the leg (any leg for a negative nLegID) whose
        /// stop (bStopLoss) or limit (otherwise) price is taken from the condition's virtual level.
        /// </summary>
        public static bool HasVirtualDependent(ITradeCondition oCondition, int nLegID, bool bStopLoss)
        {
            foreach (ITradePlanOrder oOrder in oCondition.Orders())
            {
                if (nLegID >= 0 && oOrder.LegID != nLegID)
                    continue;
                if (bStopLoss && IsStopOrder(oOrder.OrderType) && oOrder.StopOffsetUnit == OffsetUnit.enuOffsetVirtualLevel)
                    return true;
                if (!bStopLoss && IsLimitOrder(oOrder.OrderType) && oOrder.LimitOffsetUnit == OffsetUnit.enuOffsetVirtualLevel)
                    return true;
            }
            return false;
        }

        /// <summary>The price rounded to the nearest multiple of the tick size (as it is with no tick size).</summary>
        public static double RoundPrice(double dPrice, double dTickSize)
        {
            if (dTickSize <= 0)
                return dPrice;
            return Math.Round(Math.Round(dPrice / dTickSize) * dTickSize, 10);
        }

        /// <summary>The record of the series dated at or before dDate (-1 before its first record).</summary>
        public static int FindRecordByDate(CNSDPBase oDP, DateTime dDate)
        {
            return oDP.FindRecordByDate(dDate);
        }

        /// <summary>
        /// The price an offset gives: the reference price that the direction names (the bar's
        /// close, high, low or open, the prior bar's, or dBasePrice for a prior fill, a plain
        /// above/below or the market), moved up or down by the offset in its unit (points,
        /// percent of the reference, or ATRs of nATRPeriods bars). A specific price, or an offset
        /// with no unit, is the offset itself; a virtual level is dBasePrice. bRound rounds to the
        /// series' tick size.
        /// </summary>
        public static double GetPriceFromOffset(CNSDPBase oDP, int nRec, int nATRPeriods, double dOffset,
            OffsetDirection nDirection, OffsetUnit nUnit, double dBasePrice, bool bRound)
        {
            double dReference;
            double dAmount;
            int nSign = 0;
            double dPrice;

            if (nRec >= oDP.NumRec)
                nRec = oDP.NumRec - 1;
            int nPrior = Math.Max(nRec - 1, 0);

            switch (nDirection)
            {
                case OffsetDirection.enuAboveClose: dReference = oDP.get_Close(nRec); nSign = 1; break;
                case OffsetDirection.enuAboveHigh: dReference = oDP.get_High(nRec); nSign = 1; break;
                case OffsetDirection.enuBelowClose: dReference = oDP.get_Close(nRec); nSign = -1; break;
                case OffsetDirection.enuBelowLow: dReference = oDP.get_Low(nRec); nSign = -1; break;
                case OffsetDirection.enuAbovePriorFill: dReference = dBasePrice; nSign = 1; break;
                case OffsetDirection.enuBelowPriorFill: dReference = dBasePrice; nSign = -1; break;
                case OffsetDirection.enuAboveClosePrior: dReference = oDP.get_Close(nPrior); nSign = 1; break;
                case OffsetDirection.enuAboveHighPrior: dReference = oDP.get_High(nPrior); nSign = 1; break;
                case OffsetDirection.enuBelowClosePrior: dReference = oDP.get_Close(nPrior); nSign = -1; break;
                case OffsetDirection.enuBelowLowPrior: dReference = oDP.get_Low(nPrior); nSign = -1; break;
                case OffsetDirection.enuBelowOpen: dReference = oDP.get_Open(nRec); nSign = -1; break;
                case OffsetDirection.enuAboveOpen: dReference = oDP.get_Open(nRec); nSign = 1; break;
                case OffsetDirection.enuAbove: dReference = dBasePrice; nSign = 1; break;
                case OffsetDirection.enuBelow: dReference = dBasePrice; nSign = -1; break;
                default: dReference = dBasePrice > 0 ? dBasePrice : oDP.get_Close(nRec); break;
            }

            switch (nUnit)
            {
                case OffsetUnit.enuOffsetUnitPoints:
                    dAmount = dOffset;
                    break;
                case OffsetUnit.enuOffsetUnitPercent:
                    dAmount = dReference * dOffset / 100.0;
                    break;
                case OffsetUnit.enuOffsetUnitATR:
                    dAmount = oDP.ATREx(nRec, nATRPeriods > 0 ? nATRPeriods : DefaultATRPeriods) * dOffset;
                    break;
                default:
                    dAmount = 0;
                    break;
            }

            if (nUnit == OffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE || nUnit == OffsetUnit.enuOffsetUnitNone)
                dPrice = dOffset;
            else if (nUnit == OffsetUnit.enuOffsetVirtualLevel)
                dPrice = dBasePrice;
            else
                dPrice = dReference + nSign * dAmount;

            return bRound ? RoundPrice(dPrice, oDP.TickSize) : dPrice;
        }

        /// <summary>
        /// The level at dCalcDate of the line through (dDate1, fPrice1) and (dDate2, fPrice2),
        /// counted in the series' bars (its time bar offsets). False when the two points share
        /// a bar, so that no line runs through them.
        /// </summary>
        public static bool CalculateFulcrumLevel(CNSDPBase oDP, DateTime dDate1, DateTime dDate2, float fPrice1, float fPrice2,
            DateTime dCalcDate, ref float fLevel)
        {
            int nTBO1 = oDP.ConvertDateToTBO(dDate1, oDP.Periodicity, oDP.Compression);
            int nTBO2 = oDP.ConvertDateToTBO(dDate2, oDP.Periodicity, oDP.Compression);
            int nTBO = oDP.ConvertDateToTBO(dCalcDate, oDP.Periodicity, oDP.Compression);

            if (nTBO1 == nTBO2)
            {
                if (fPrice1 != fPrice2)
                    return false;
                fLevel = fPrice1;
                return true;
            }
            fLevel = (float)(fPrice1 + (fPrice2 - fPrice1) * (double)(nTBO - nTBO1) / (nTBO2 - nTBO1));
            return true;
        }

        /// <summary>Order support with every order type, action, time in force and route the program knows, for plans that no broker checks (strategies, templates).</summary>
        public static IOrderSupport GetBaseOrderSupport()
        {
            COrderSupport oSupport = new COrderSupport();
            oSupport.Broker = string.Empty;
            oSupport.DefaultRoute = DefaultRoute;
            oSupport.PaperBased = true;
            oSupport.AllorNone = true;
            OrderAction[] anActions = { OrderAction.enuBuy, OrderAction.enuSell, OrderAction.enuSellShort, OrderAction.enuCover };
            TimeInForce[] anTIFs = { TimeInForce.enuDay, TimeInForce.enuGTC };
            string[] asRoutes = { DefaultRoute };
            foreach (enuSymbolType nSymbolType in Enum.GetValues(typeof(enuSymbolType)))
            {
                foreach (OrderType nOrderType in new[] { OrderType.enuMarket, OrderType.enuLimit, OrderType.enuStopMarket, OrderType.enuStopLimit, OrderType.enuTrailingStop, OrderType.enuMarketClose, OrderType.enuMarketOpen })
                {
                    if (!oSupport.IsOrderTypeSupported(nSymbolType, nOrderType))
                        oSupport.AddOrderTypeSupport(nSymbolType, nOrderType, anActions, asRoutes, anTIFs, true);
                }
            }
            return oSupport;
        }

        public static string OrderTypeToString(OrderType nOrderType)
        {
            switch (nOrderType)
            {
                case OrderType.enuNoOrder: return "None";
                case OrderType.enuMarket: return "Market";
                case OrderType.enuLimit: return "Limit";
                case OrderType.enuStopMarket: return "Stop";
                case OrderType.enuStopLimit: return "Stop Limit";
                case OrderType.enuTrailingStop: return "Trailing Stop";
                case OrderType.enuMarketClose: return "Market on Close";
                case OrderType.enuMarketOpen: return "Market on Open";
                case OrderType.enuLimitClose: return "Limit on Close";
                case OrderType.enuLimitOpen: return "Limit on Open";
            }
            return nOrderType.ToString().Replace("enu", string.Empty);
        }

        public static string OrderClassToString(IOrder.enuOrderClass nOrderClass)
        {
            switch (nOrderClass)
            {
                case IOrder.enuOrderClass.enuStockFuture: return "Stock";
                case IOrder.enuOrderClass.enuCall: return "Call";
                case IOrder.enuOrderClass.enuPut: return "Put";
                case IOrder.enuOrderClass.enuSpread: return "Spread";
                case IOrder.enuOrderClass.enuSpreadA: return "Spread Leg A";
                case IOrder.enuOrderClass.enuSpreadB: return "Spread Leg B";
                case IOrder.enuOrderClass.ocOption: return "Option";
            }
            return nOrderClass.ToString();
        }

        public static string OrderActionToString(OrderAction nOrderAction)
        {
            switch (nOrderAction)
            {
                case OrderAction.enuBuy: return "Buy";
                case OrderAction.enuSell: return "Sell";
                case OrderAction.enuSellShort: return "Sell Short";
                case OrderAction.enuCover: return "Buy to Cover";
            }
            return "None";
        }

        public static string OrderTIFToString(TimeInForce nTIF)
        {
            switch (nTIF)
            {
                case TimeInForce.enuDay: return "Day";
                case TimeInForce.enuDayNB: return "Day (next bar)";
                case TimeInForce.enuDayPlus: return "Day+";
                case TimeInForce.enuGTC: return "GTC";
                case TimeInForce.enuIOC: return "IOC";
                case TimeInForce.enuOPG: return "OPG";
            }
            return "None";
        }

        public static string OrderEventToString(OrderEvent nOrderEvent)
        {
            switch (nOrderEvent)
            {
                case OrderEvent.enuOrderNotSubmitted: return "Not Submitted";
                case OrderEvent.enuOrderAcknowleged: return "Acknowledged";
                case OrderEvent.enuOrderLive: return "Live";
                case OrderEvent.enuOrderExecuted: return "Executed";
                case OrderEvent.enuOrderCanceled: return "Cancelled";
                case OrderEvent.enuOrderRejected: return "Rejected";
                case OrderEvent.enuOrderRemoved: return "Removed";
                case OrderEvent.enuOrderExecuting: return "Partially Filled";
                case OrderEvent.enuOrderSubmitted: return "Submitted";
                case OrderEvent.enuOrderExpired: return "Expired";
            }
            return nOrderEvent.ToString().Replace("enuOrder", string.Empty);
        }

        public static string OffsetUnitToString(OffsetUnit nUnit)
        {
            switch (nUnit)
            {
                case OffsetUnit.enuOffsetUnitNone: return "None";
                case OffsetUnit.enuOffsetUnitATR: return "ATR";
                case OffsetUnit.enuOffsetUnitPercent: return "Percent";
                case OffsetUnit.enuOffsetUnitPoints: return "Points";
                case OffsetUnit.enuOffsetVirtualLevel: return "Condition Level";
                case OffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE: return "Price";
                case OffsetUnit.Broker: return "Broker";
            }
            return nUnit.ToString();
        }

        public static string OffsetDirectionToString(OffsetDirection nDirection)
        {
            switch (nDirection)
            {
                case OffsetDirection.enuAboveClose: return "Above Close";
                case OffsetDirection.enuAboveHigh: return "Above High";
                case OffsetDirection.enuBelowClose: return "Below Close";
                case OffsetDirection.enuBelowLow: return "Below Low";
                case OffsetDirection.enuAbovePriorFill: return "Above Prior Fill";
                case OffsetDirection.enuBelowPriorFill: return "Below Prior Fill";
                case OffsetDirection.enuAboveClosePrior: return "Above Prior Close";
                case OffsetDirection.enuAboveHighPrior: return "Above Prior High";
                case OffsetDirection.enuBelowClosePrior: return "Below Prior Close";
                case OffsetDirection.enuBelowLowPrior: return "Below Prior Low";
                case OffsetDirection.enuBelowOpen: return "Below Open";
                case OffsetDirection.enuAboveOpen: return "Above Open";
                case OffsetDirection.enuAbove: return "Above";
                case OffsetDirection.enuBelow: return "Below";
                case OffsetDirection.OFFSET_DIRECTION_AT_MARKET: return "At Market";
                case OffsetDirection.OneHundredPercent: return "100%";
            }
            return "Unspecified";
        }
    }
}
