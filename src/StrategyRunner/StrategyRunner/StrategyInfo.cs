/*
 * Holds the data-contract records for a trading strategy and its positions. StrategyInfo can be
 * built from explicit values, a DataRow or an XML string, and copied onto another instance.
 * PositionInfo is filled from a DataRow through SetFromDataRow. It is copied, formatted as text or
 * delimited rows, given identifiers, and ordered field by field. Position adds a strategy name and
 * its own trade plan name. Most members wrap their body in try/catch and log through
 * modOTError.LogError. A failure part way through therefore leaves an object partly filled, or
 * returns "" or 0, instead of throwing to the caller.
 */
using System;
using System.Data;
using System.Xml;
using System.Collections.Generic;
using System.Runtime.Serialization;
using DravoNo;
using VTUtility100;

namespace StrategyRunner
{
	/// <summary>
	/// Only members marked DataMember take part in data-contract serialization, so BaseListId,
	/// SystemId, FileName, CustNum and Profile are dropped when an instance is serialized.
	/// </summary>
	[DataContract]
	public class StrategyInfo
	{
		[DataMember] public DateTime LastPublished { get; set; }
		[DataMember] public string RunStatus { get; set; }
		[DataMember] public string RunServer { get; set; }
		public int BaseListId { get; set; }
		[DataMember] public string Name;
		[DataMember] public string ShortName;
		[DataMember] public int Id;
		public int SystemId;
		[DataMember] public DateTime LastOrderDate { get; set; }
		[DataMember] public DateTime LastPositionDate { get; set; }
		[DataMember] public double Allocation;
		[DataMember] public bool RealTime { get; set; }
		[DataMember] public int RunListId { get; set; }
		[DataMember] public string SymbolList { get; set; }
		[DataMember] public string Type { get; set; }
		[DataMember] public bool Optimized { get; set; }
		[DataMember] public bool MechanicalExits { get; set; }
		[DataMember] public string Direction { get; set; }
		[DataMember] public string Periodicity { get; set; }
		[DataMember] public int Compression { get; set; }

		[DataMember] public List<OrderInfo> OpeningOrders;
		[DataMember] public List<OrderInfo> ClosingOrders;
		[DataMember] public List<PositionInfo> OpenPositions;
		[DataMember] public List<SignalInfo> Signals;

		public string FileName { get; set; }
		public int CustNum { get; set; }
		public string Profile { get; set; }

		/// <summary>
		/// FileName is the part of name before the first '-': "ABC-Long" gives "ABC", a name
		/// without '-' is used whole, and "-X" gives an empty string. A null name throws at IndexOf
		/// after Name and ShortName are set, which leaves Id, Allocation, RunStatus and the four
		/// lists unset.
		/// </summary>
		public StrategyInfo(int id, string name, string shortName, double allocation)
		{
		try
		{
			Name = name;
			ShortName = shortName;

			int ix = name.IndexOf('-');
			if( ix >= 0 )
			  FileName = name.Substring(0,ix);
			else
			  FileName = name;

			Id = id;
			Allocation = allocation;
			OpeningOrders = new List<OrderInfo>();
			ClosingOrders = new List<OrderInfo>();
			OpenPositions = new List<PositionInfo>();
			Signals = new List<SignalInfo>();
			RunStatus = "N/A";
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// Unlike the overload above, FileName is not derived here and stays null, and Allocation
		/// is fixed at 1.0.
		/// </summary>
		public StrategyInfo(int id, string name, string shortName)
		{
		try
		{
			Name = name;
			ShortName = shortName;
			Id = id;
			Allocation = 1.0;
			RunStatus = "N/A";
			OpeningOrders = new List<OrderInfo>();
			ClosingOrders = new List<OrderInfo>();
			OpenPositions = new List<PositionInfo>();
			Signals = new List<SignalInfo>();
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// Id and SystemId both come from the SystemId column, and Profile starts as the file
		/// column value before any fallback. Allocation is always 1.0 here. A null date column reads
		/// as DateTime.MinValue. Any missing column or other null in a value-type column is logged
		/// and leaves later fields unset.
		/// </summary>
		public StrategyInfo(DataRow strategyRow)
		{
		try
		{
			Id = strategyRow.Field<int>("SystemId");
			SystemId = Id;
			Name = strategyRow.Field<string>("SystemName");
			ShortName = strategyRow.Field<string>("SystemShortName");
			// A null SystemFile value makes FileName null, which does not equal string.Empty, so
			// the name-based fallback below is skipped for it.
			FileName = strategyRow.Field<string>("SystemFile");
			Profile = FileName;
			Type = strategyRow.Field<string>("StrategyType");
			Optimized = strategyRow.Field<bool>("Optimized");
			MechanicalExits = strategyRow.Field<bool>("MechanicalExits");
			CustNum = strategyRow.Field<int>("CustNum");
			Direction = strategyRow.Field<string>("Direction");
			Periodicity = strategyRow.Field<string>("Periodicity");
			RunListId = strategyRow.Field<int>("RunListId");
			LastOrderDate = strategyRow.Field<DateTime?>("LastOrderDate") ?? DateTime.MinValue;
			LastPositionDate = strategyRow.Field<DateTime?>("LastPositionDate") ?? DateTime.MinValue;
			LastPublished = strategyRow.Field<DateTime?>("LastPublished") ?? DateTime.MinValue;

			RunStatus = strategyRow.Field<string>("PublishingStatus");
			RunServer = strategyRow.Field<string>("RunServer");

			// Runs after Name is read, because the fallback needs it. A null Name throws here, and
			// the lists and Allocation are then left unset.
			if (FileName == string.Empty)
			{
				// Get the file name from the strategy name
				int ix = Name.IndexOf('-');
				if (ix >= 0)
					FileName = Name.Substring(0, ix);
				else
					FileName = Name;
			}
			Allocation = 1.0;
			OpeningOrders = new List<OrderInfo>();
			ClosingOrders = new List<OrderInfo>();
			OpenPositions = new List<PositionInfo>();
			Signals = new List<SignalInfo>();
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// Expects a root element named StrategyInfo whose attributes carry the values. Malformed
		/// XML throws from LoadXml. Text that int.Parse rejects throws at that field. Either way
		/// the exception is logged and every later field keeps its default.
		/// </summary>
		public StrategyInfo(string xmlInfo)
		{
		try
		{
			XmlDocument xDoc = new XmlDocument();
			xDoc.LoadXml(xmlInfo);
			XmlNode strategyNode = xDoc.SelectSingleNode("/StrategyInfo");

			Id = int.Parse(modXmlUtils.GetXMLValue(strategyNode, "@Id", "0"));
			Name = modXmlUtils.GetXMLValue(strategyNode, "@Name", "N/A");
			ShortName = string.Empty;
			CustNum = int.Parse(modXmlUtils.GetXMLValue(strategyNode, "@CustNum", "0"));
			SymbolList = modXmlUtils.GetXMLValue(strategyNode, "@SymbolList", string.Empty);
			Direction = modXmlUtils.GetXMLValue(strategyNode, "@Direction", "Both");
			Periodicity = modXmlUtils.GetXMLValue(strategyNode, "@Periodicity", "Daily");
			RunListId = int.Parse(modXmlUtils.GetXMLValue(strategyNode, "@RunListId", "0"));
			// RunListId must be parsed first, because this fallback and BaseListId both use its
			// text: an empty SymbolList with RunListId 42 becomes "42".
			if (SymbolList == string.Empty)
				SymbolList = RunListId.ToString();
			BaseListId = int.Parse(modXmlUtils.GetXMLValue(strategyNode, "@BaseListId", RunListId.ToString()));
			Profile = modXmlUtils.GetXMLValue(strategyNode, "@Profile", "N/A");
			FileName = modXmlUtils.GetXMLValue(strategyNode, "@StrategyFile", string.Empty);
			if (FileName == string.Empty)
			{
				// Get the file name from the strategy name
				int ix = Name.IndexOf('-');
				if (ix >= 0)
					FileName = Name.Substring(0, ix);
				else
					FileName = Name;
			}
			Type = modXmlUtils.GetXMLValue(strategyNode, "@Type", "N/A");
			// Only the exact text "0" reads as false; "1" or any other text gives true.
			Optimized = modXmlUtils.GetXMLValue(strategyNode, "@Optimized", "0") == "0" ? false : true;
			MechanicalExits = modXmlUtils.GetXMLValue(strategyNode, "@MechanicalExits", "0") == "0" ? false : true;
			Allocation = 1.0;
			OpeningOrders = new List<OrderInfo>();
			ClosingOrders = new List<OrderInfo>();
			OpenPositions = new List<PositionInfo>();
			Signals = new List<SignalInfo>();
			RunStatus = "N/A";
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// Copies only identity, type, flags, last order and publish dates, run status and
		/// periodicity. Allocation, FileName, Direction, RunListId, LastPositionDate and the other
		/// fields keep the target's values. With baseInfoOnly true the target's lists are left
		/// untouched, and Signals is never copied. A null source list throws, is logged, and leaves
		/// later lists uncopied.
		/// </summary>
		public void CopyTo(StrategyInfo strategyTo, bool baseInfoOnly)
		{
		try
		{
			strategyTo.Id = Id;
			strategyTo.Name = Name;
			strategyTo.ShortName = ShortName;
			strategyTo.Type = Type;
			strategyTo.MechanicalExits = MechanicalExits;
			strategyTo.Optimized = Optimized;

			strategyTo.LastOrderDate = LastOrderDate;
			strategyTo.LastPublished = LastPublished;
			strategyTo.RunStatus = RunStatus;

			strategyTo.Periodicity = Periodicity;

			if (!baseInfoOnly)
			{
				// Each list is new, so adding to or removing from one side does not change the
				// other. The PositionInfo elements themselves are the same objects in both lists.
				strategyTo.OpeningOrders = new List<OrderInfo>(OpeningOrders.Count);
				foreach (OrderInfo order in OpeningOrders)
					strategyTo.OpeningOrders.Add(order);
				strategyTo.ClosingOrders = new List<OrderInfo>(ClosingOrders.Count);
				foreach (OrderInfo order in ClosingOrders)
					strategyTo.ClosingOrders.Add(order);
				strategyTo.OpenPositions = new List<PositionInfo>(OpenPositions.Count);
				foreach (PositionInfo position in OpenPositions)
					strategyTo.OpenPositions.Add(position);
			}
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// True only when exits are mechanical, the strategy is not optimized and Type is not "MR".
		/// For example, MechanicalExits true with Type "MR" gives false, while a null Type passes
		/// the third test.
		/// </summary>
		public bool Mechanical { get { return MechanicalExits && !Optimized && Type != "MR"; } }

		public override string ToString()
		{
		try
		{
			return string.Format("Id={0},Name={1},Allocation={2}", Id, Name, Allocation);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		public string ToCSV()
		{
		try
		{
			// Pipe-delimited: Id 7, Name "Alpha" and Allocation 1.0 give "7|Alpha|1".
			return string.Format("{0}|{1}|{2}", Id, Name, Allocation);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}
	}

	/// <summary>
	/// Only Symbol, StrategyId, CloseableQuantity and DataXML carry DataMember, so every other
	/// field is lost in data-contract serialization.
	/// </summary>
	[DataContract]
	public class PositionInfo : IComparable
	{
		[DataMember] public TELDAREL.SymbolInfo Symbol { get; set; }
		public string Id { get; set; }
		public bool FromLegacySystem { get; set; }
		[DataMember] public int StrategyId { get; set; }
		public int AccountId { get; set; }
		public int PortfolioId { get; set; }
		public DateTime EntryDate { get; set; }
		public decimal EntryPrice { get; set; }
		public DateTime ExitDate { get; set; }
		public decimal ExitPrice { get; set; }
		public int Quantity { get; set; }
		public double QuantityPerc { get; set; }
		[DataMember] public int CloseableQuantity { get; set; }
		public double CloseableQuantityPerc { get; set; }
		public decimal LastExecutionPrice { get; set; }
		public decimal LastPrice { get; set; }
		public decimal CurrentPL { get; set; }
		public double CurrentPLPerc { get; set; }
		public decimal RealizedPL { get; set; }
		public double RealizedPLPerc { get; set; }
		public decimal Equity { get; set; }
		public byte FundingStyle { get; set; }
		[DataMember] public string DataXML { get; set; }
		/// <summary>
		/// Position declares a field of the same name that hides this one. SetFromDataRow and the
		/// (int, SymbolInfo) constructor write this one.
		/// </summary>
		public string TradePlanName;

		/// <summary>
		/// Has no try/catch, so a null Symbol throws to the caller. EntryDate contributes a
		/// 14-digit stamp down to the second. This layout differs from ConstructId, so the two
		/// strings are not interchangeable.
		/// </summary>
		public string Key { get { return Symbol.Key + ";" + EntryDate.ToString("yyyyMMddHHmmss") + ";" + StrategyId.ToString("0"); } }

		/// <summary>
		/// Leaves Symbol and TradePlanName null, so Key, the descriptions and ToCSV fail or log
		/// until Symbol is set.
		/// </summary>
		public PositionInfo()
		{
		try
		{
			Id = string.Empty;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		public PositionInfo(int strategyId, TELDAREL.SymbolInfo symbol)
		{
		try
		{
			Symbol = symbol;
			StrategyId = strategyId;
			Id = string.Empty;
			TradePlanName = string.Empty;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// SetFromDataRow catches and logs its own failures, so a bad row yields a partly filled
		/// object rather than an exception.
		/// </summary>
		public PositionInfo(DataRow positionRow, bool systems)
		{
		try
		{
			SetFromDataRow(positionRow, systems);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// The systems flag picks the column set. True reads SystemId and FromLegacySystem. False
		/// reads StrategyId and forces FromLegacySystem to false. The Type byte is cast straight to
		/// enuSymbolType. Field&lt;T&gt; on a non-nullable type throws on a null column, and fields
		/// are assigned in order. A null ExitDate therefore leaves ExitDate and every field after
		/// it at their defaults.
		/// </summary>
		public void SetFromDataRow(DataRow position, bool systems)
		{
		try
		{
			Symbol = new TELDAREL.SymbolInfo(position.Field<string>("Symbol"), position.Field<string>("Country"), position.Field<string>("Exchange"), (enuSymbolType)position.Field<byte>("Type"));
			if (systems)
			{
				StrategyId = position.Field<int>("SystemId");
				FromLegacySystem = position.Field<bool>("FromLegacySystem");
			}
			else
			{
				StrategyId = position.Field<int>("StrategyId");
				FromLegacySystem = false;
			}
			EntryDate = position.Field<DateTime>("EntryDate");
			Id = position.Field<string>("Id");
			EntryPrice = position.Field<decimal>("EntryPrice");
			Quantity = position.Field<int>("Quantity");
			QuantityPerc = position.Field<double>("QuantityPerc");
			CloseableQuantity = position.Field<int>("CloseableQuantity");
			CloseableQuantityPerc = position.Field<double>("CloseableQuantityPerc");
			ExitDate = position.Field<DateTime>("ExitDate");
			ExitPrice = position.Field<decimal>("ExitPrice");
			LastPrice = position.Field<decimal>("LastPrice");
			CurrentPL = position.Field<decimal>("CurrentPL");
			CurrentPLPerc = position.Field<double>("CurrentPLPerc");
			RealizedPL = position.Field<decimal>("RealizedPL");
			RealizedPLPerc = position.Field<double>("RealizedPLPerc");
			Equity = position.Field<decimal>("Equity");
			FundingStyle = position.Field<byte>("FundingStyle");
			TradePlanName = position.Field<string>("TradePlanName");
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// Copies every value field, including LastExecutionPrice, which SetFromDataRow never sets.
		/// DataXML and TradePlanName are not copied. Symbol is assigned by reference, so both
		/// positions share one SymbolInfo.
		/// </summary>
		public void CopyTo(PositionInfo positionTo)
		{
		try
		{
			positionTo.Symbol = Symbol;
			positionTo.StrategyId = StrategyId;
			positionTo.AccountId = AccountId;
			positionTo.PortfolioId = PortfolioId;
			positionTo.EntryDate = EntryDate;
			positionTo.Id = Id;
			positionTo.EntryPrice = EntryPrice;
			positionTo.Quantity = Quantity;
			positionTo.QuantityPerc = QuantityPerc;
			positionTo.CloseableQuantity = CloseableQuantity;
			positionTo.CloseableQuantityPerc = CloseableQuantityPerc;
			positionTo.ExitDate = ExitDate;
			positionTo.ExitPrice = ExitPrice;
			positionTo.LastPrice = LastPrice;
			positionTo.CurrentPL = CurrentPL;
			positionTo.CurrentPLPerc = CurrentPLPerc;
			positionTo.RealizedPL = RealizedPL;
			positionTo.RealizedPLPerc = RealizedPLPerc;
			positionTo.Equity = Equity;
			positionTo.FundingStyle = FundingStyle;
			positionTo.LastExecutionPrice = LastExecutionPrice;
			positionTo.FromLegacySystem = FromLegacySystem;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// Semicolon-separated. EntryDate uses the current culture's default date format.
		/// </summary>
		public string VeryShortDescription()
		{
		try
		{
			return string.Format("{0};{1};{2};{3}",
								 StrategyId,
								 Symbol.Symbol.ToString(),
								 EntryDate,
								 Quantity);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		public string ShortDescription()
		{
		try
		{
			return string.Format("StrategyId={0},Symbol={1},EntryDate={2},ExitDate{3},Quantity={4}",
								 StrategyId,
								 Symbol.Symbol,
								 EntryDate,
								 ExitDate,
								 Quantity);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		/// <summary>
		/// Lets a caller holding a plain PositionInfo include a strategy name it knows from
		/// elsewhere.
		/// </summary>
		public string ShortDescription(string strategyName)
		{
		try
		{
			return string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate{4},Quantity={5}",
								 StrategyId,
								 strategyName,
								 Symbol.Symbol,
								 EntryDate,
								 ExitDate,
								 Quantity);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		public override string ToString()
		{
		try
		{
			// Leaves out Id, FromLegacySystem, AccountId, PortfolioId, both percent P&L fields,
			// DataXML and TradePlanName. The symbol text comes from SymbolInfo.ToString.
			return string.Format("StrategyId={0},{1},EntryDate={2},EntryPrice={3},ExitDate={4},ExitPrice={5},Quantity={6},QuantityPerc={7},CloseableQuantity={8},CloseableQuantityPerc={9},LastExecutionPrice={10},LastPrice={11},CurrentPL={12},RealizedPL={13},FundingStyle={14},Equity={15}",
				StrategyId,
				Symbol.ToString(),
				EntryDate,
				EntryPrice,
				ExitDate,
				ExitPrice,
				Quantity,
				QuantityPerc,
				CloseableQuantity,
				CloseableQuantityPerc,
				LastExecutionPrice,
				LastPrice,
				CurrentPL,
				RealizedPL,
				FundingStyle,
				Equity);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		public string ToCSV(char separator)
		{
		try
		{
			// Only the Id column is quoted, and only when the separator is not a tab. With ',' an
			// Id of a;b is written as "a;b" inside quotes.
			string quotes = separator == '\t' ? string.Empty : "\"";
			// Column order: StrategyId, the symbol's CSV text, EntryDate, Id, then Quantity
			// through FundingStyle as listed. The last column is always 0. The separator is not
			// passed to Symbol.ToCSV.
			return string.Format("{2}{0}{3}{0}{4}{0}{1}{5}{1}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}{0}{15}{0}{16}{0}{17}{0}{18}{0}{19}{0}{20}",
				separator,
				quotes,
				StrategyId,
				Symbol.ToCSV(),
				EntryDate,
				Id,
				Quantity,
				QuantityPerc,
				CloseableQuantity,
				CloseableQuantityPerc,
				Equity,
				EntryPrice,
				ExitDate,
				ExitPrice,
				LastPrice,
				RealizedPL,
				RealizedPLPerc,
				CurrentPL,
				CurrentPLPerc,
				FundingStyle,
				0);
		}
		catch ( Exception e )
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		public string ToCSV()
		{
		try
		{
			// A comma separator means the Id column is quoted.
			return ToCSV(',');
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		public string ConstructId(DateTime openingOrderDate, int direction, bool keepTimestamp)
		{
		try
		{
			// Uses this position's own StrategyId and Symbol.
			return ConstructId(StrategyId, Symbol, openingOrderDate, direction, keepTimestamp);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		/// <summary>
		/// Without keepTimestamp the time of day is replaced by 09:30:00 on the same date, so
		/// orders on one day collapse to one stamp. Strategy 12 with direction -3 gives
		/// "&lt;yyyyMMdd&gt;093000;S;&lt;country&gt;;&lt;type byte&gt;;&lt;symbol&gt;;12".
		/// Direction 0 gives "U". A null symbol throws, is logged, and returns "".
		/// </summary>
		public static string ConstructId(int strategyId, TELDAREL.SymbolInfo symbol, DateTime openingOrderDate, int direction, bool keepTimestamp)
		{
		try
		{
			DateTime date = openingOrderDate;
			if( !keepTimestamp )
				date = openingOrderDate.Date.Add(new TimeSpan(9, 30, 0));
			return date.ToString("yyyyMMddHHmmss") + ";" + (direction > 0 ? "L" : direction < 0 ? "S" : "U") + ";" + symbol.Country + ";" + (byte)symbol.Type + ";" + symbol.Symbol + ";" + strategyId.ToString("0");
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		/// <summary>
		/// Ordered comparison across the fields, in sequence, stopping at the first difference;
		/// prices and P&amp;L are compared exactly. Id, LastExecutionPrice, FundingStyle, AccountId
		/// and PortfolioId are not compared. A null or non-PositionInfo argument throws inside the
		/// try, is logged, and is reported as equal (0).
		/// </summary>
		public int CompareTo(object obj)
		{
		try
		{
			PositionInfo position = (PositionInfo)obj;

			int x;
			x = Symbol.CompareTo(position.Symbol);
				if (x != 0)
					return x;
			x = StrategyId.CompareTo(position.StrategyId);
				if (x != 0)
					return x;
			x = EntryDate.CompareTo(position.EntryDate);
				if (x != 0)
					return x;
			x = EntryPrice.CompareTo(position.EntryPrice);
				if (x != 0)
					return x;
			x = CloseableQuantity.CompareTo(position.CloseableQuantity);
				if (x != 0)
					return x;
			x = CloseableQuantityPerc.CompareTo(position.CloseableQuantityPerc);
				if (x != 0)
					return x;
			x = ExitDate.CompareTo(position.ExitDate);
				if (x != 0)
					return x;
			x = ExitPrice.CompareTo(position.ExitPrice);
				if (x != 0)
					return x;
			x = CurrentPL.CompareTo(position.CurrentPL);
				if (x != 0)
					return x;
			x = CurrentPLPerc.CompareTo(position.CurrentPLPerc);
				if (x != 0)
					return x;
			x = RealizedPL.CompareTo(position.RealizedPL);
				if (x != 0)
					return x;
			x = RealizedPLPerc.CompareTo(position.RealizedPLPerc);
				if (x != 0)
					return x;
			x = Quantity.CompareTo(position.Quantity);
				if (x != 0)
					return x;
			x = QuantityPerc.CompareTo(position.QuantityPerc);
				if (x != 0)
					return x;
			x = Equity.CompareTo(position.Equity);
				if (x != 0)
					return x;
			x = LastPrice.CompareTo(position.LastPrice);
				if (x != 0)
					return x;

			return 0;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return 0;
		}
		}

		/// <summary>
		/// A looser match than CompareTo. It skips the percent fields, CurrentPL, Equity and
		/// LastPrice, and rounds prices and RealizedPL half away from zero. With numDecimals 2,
		/// 10.125 and 10.13 both round to 10.13 and match, while 10.124 rounds to 10.12 and orders
		/// before them. A numDecimals outside 0 to 28 makes Math.Round throw, which is logged and
		/// returns 0.
		/// </summary>
		public int CompareTo_BasicInfo(object obj, int numDecimals, bool daily)
		{
		try
		{
			PositionInfo position = (PositionInfo)obj;

			int x;
			x = Symbol.CompareTo(position.Symbol);
				if (x != 0)
					return x;
			x = StrategyId.CompareTo(position.StrategyId);
				if (x != 0)
					return x;
			x = EntryDate.CompareTo(position.EntryDate);
				if (x != 0)
					return x;
			x = Math.Round(EntryPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(position.EntryPrice, numDecimals, MidpointRounding.AwayFromZero));
				if (x != 0)
					return x;
			x = CloseableQuantity.CompareTo(position.CloseableQuantity);
				if (x != 0)
					return x;
			x = ExitDate.CompareTo(position.ExitDate);
				if (x != 0)
					return x;
			x = Math.Round(ExitPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(position.ExitPrice, numDecimals, MidpointRounding.AwayFromZero));
				if (x != 0)
					return x;
			x = Math.Round(RealizedPL, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(position.RealizedPL, numDecimals, MidpointRounding.AwayFromZero));
				if (x != 0)
					return x;
			x = Quantity.CompareTo(position.Quantity);
				if (x != 0)
					return x;
			return 0;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return 0;
		}
		}
	}

	/// <summary>
	/// Code that holds a Position through a PositionInfo reference sees the base TradePlanName
	/// field and the base description methods, not the ones declared here.
	/// </summary>
	[DataContract]
	public class Position : PositionInfo
	{
		[DataMember] public string StrategyName;
		[DataMember] public string TradePlanName;	// Trade plan identifier with which the order linked to this position was sent to the broker

		/// <summary>
		/// The base constructor sets the base TradePlanName to empty. Only this class's field
		/// receives tradePlanName.
		/// </summary>
		public Position(int strategyId, string strategyName, string tradePlanName, TELDAREL.SymbolInfo symbol)
			: base(strategyId, symbol)
		{
		try
		{
			StrategyName = strategyName;
			TradePlanName = tradePlanName;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// The base constructor runs SetFromDataRow first; the trade plan name it reads lands in
		/// the base field and is then copied into this one.
		/// </summary>
		public Position(string strategyName, DataRow positionRow, bool systems)
			: base(positionRow, systems)
		{
		try
		{
			StrategyName = strategyName;
			TradePlanName = base.TradePlanName;
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		}
		}

		/// <summary>
		/// This method is not virtual in the base class and is not an override. A call made through
		/// a PositionInfo reference therefore runs the base version, which has no strategy name.
		/// </summary>
		public string VeryShortDescription()
		{
		try
		{
			return string.Format("{0};{1};{2};{3};{4}",
								 StrategyId,
								 StrategyName,
								 Symbol.Symbol.ToString(),
								 EntryDate,
								 Quantity);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}

		/// <summary>
		/// Hides only the parameterless base overload. ShortDescription(string) still comes from
		/// PositionInfo.
		/// </summary>
		public new string ShortDescription()
		{
		try
		{
			return string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate{4},Quantity={5}",
								 StrategyId,
								 StrategyName,
								 Symbol.Symbol.ToString(),
								 EntryDate,
								 ExitDate,
								 Quantity);
		}
		catch (Exception e)
		{
		  modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
		  return "";
		}
		}
	}
}
