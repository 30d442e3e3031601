// Stand-in for the ETWebService SOAP server (the Elite Trader web service), which can't be had: hosts
// VTBrokerageEngine100's own contract (ETWebService.ETWebServiceSoap, SOAP 1.1 over HTTP) on 127.0.0.1. The users come
// from an XML file; strategies, accounts, orders and positions are kept in memory, and every answer is
// computed from what the clients sent. Each "EliteTrader" operation does what its twin without the prefix
// does.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.ServiceModel;
using System.Xml;
using VTBrokerageEngine100.ETWebService;

namespace ETWebServiceServer
{
	/// <summary>
	/// Each SOAP call on ETWebServiceService goes to Reply, which takes the operation name from the
	/// response type's name minus "Response", makes an empty reply body, and passes both bodies to
	/// ETWebServiceHost.Answer wrapped in Fields, which reads and writes their public fields by
	/// reflection. Answer drops an "EliteTrader" prefix and a trailing 3. Under Lock it checks the
	/// name and password, and Do then switches on the operation name to work on the in-memory
	/// dictionaries. Answer finally writes the operation's Result flag and sError into the reply.
	/// The one service instance takes concurrent calls, so Lock guards the shared state.
	/// </summary>
	public class ETUser
	{
		public string Name;
		public string Password;
		public List<int> Subscribes = new List<int>();
	}

	public class ETServerStrategy
	{
		public int Id;
		public string Name;
		public string Owner;
		public eUploadStatus Status;
	}

	/// <summary>A stored order or position, and whether it came with a simulation upload.</summary>
	public class ETRecord<T>
	{
		public T Item;
		public bool Simulation;
	}

	public class ETWebServiceHost : IDisposable
	{
		public readonly object Lock = new object();
		public readonly Dictionary<string, ETUser> Users = new Dictionary<string, ETUser>(StringComparer.OrdinalIgnoreCase);
		public readonly Dictionary<int, ETServerStrategy> Strategies = new Dictionary<int, ETServerStrategy>();
		/// <summary>Each account's last values (cash, buying power, equity, margin, long and short value), by user, broker and account.</summary>
		public readonly Dictionary<string, double[]> Accounts = new Dictionary<string, double[]>(StringComparer.OrdinalIgnoreCase);
		public readonly Dictionary<string, ETRecord<ETPosition>> Positions = new Dictionary<string, ETRecord<ETPosition>>(StringComparer.OrdinalIgnoreCase);
		public readonly Dictionary<string, ETRecord<ETOrder>> Orders = new Dictionary<string, ETRecord<ETOrder>>(StringComparer.OrdinalIgnoreCase);
		private ServiceHost moHost;

		public string Address { get; private set; }

		/// <summary>Reads the users and strategies (see ETWebServiceServer.xml).</summary>
		public void Load(string sXml)
		{
			XmlDocument xDoc = new XmlDocument();
			xDoc.LoadXml(sXml);
			lock (Lock)
			{
				foreach (XmlElement xStrategy in xDoc.SelectNodes("/ETWebService/Strategy"))
				{
					int nId = int.Parse(xStrategy.GetAttribute("Id"));
					Strategies[nId] = new ETServerStrategy { Id = nId, Name = xStrategy.GetAttribute("Name"), Owner = xStrategy.GetAttribute("Owner") };
				}
				foreach (XmlElement xUser in xDoc.SelectNodes("/ETWebService/User"))
				{
					ETUser user = new ETUser { Name = xUser.GetAttribute("Name"), Password = xUser.GetAttribute("Password") };
					user.Subscribes.AddRange(xUser.GetAttribute("Subscribes").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse));
					Users[user.Name] = user;
				}
			}
		}

		public void Start(int nPort)
		{
			Address = "http://127.0.0.1:" + nPort + "/ETWebService.asmx";
			moHost = new ServiceHost(new ETWebServiceService(this));
			moHost.AddServiceEndpoint(typeof(ETWebServiceSoap), new BasicHttpBinding(), Address);
			moHost.Open();
		}

		public void Dispose()
		{
			if (moHost != null)
			{
				try { moHost.Close(TimeSpan.FromSeconds(2)); } catch (Exception) { moHost.Abort(); }
				moHost = null;
			}
		}

		/// <summary>Answers one operation: reads the request body's fields, fills the reply body's.</summary>
		internal void Answer(string sOperation, Fields oIn, Fields oOut)
		{
			string sBase = sOperation.StartsWith("EliteTrader") ? sOperation.Substring("EliteTrader".Length).TrimEnd('3') : sOperation;
			string sError = null;
			bool bResult = false;
			lock (Lock)
			{
				ETUser user;
				if (!Users.TryGetValue(oIn.Get<string>("sNirvanaID") ?? "", out user) || user.Password != oIn.Get<string>("sNirvanaPW"))
				{
					sError = "Invalid user ID or password.";
				}
				else
				{
					bResult = Do(sBase, user, oIn, oOut, ref sError);
				}
			}
			oOut.Set(sOperation + "Result", bResult);
			oOut.Set("sError", sError);
		}

		private bool Do(string sOperation, ETUser user, Fields oIn, Fields oOut, ref string sError)
		{
			ETServerStrategy strategy;
			int nStrategyID = oIn.Has("nStrategyID") ? oIn.Get<int>("nStrategyID") : 0;
			switch (sOperation)
			{
				case "NewStrategy":
				{
					string sName = oIn.Get<string>("sStrategyName");
					if (!NameFree(user, sName, ref sError)) return false;
					int nId = Strategies.Count == 0 ? 1 : Strategies.Keys.Max() + 1;
					Strategies[nId] = new ETServerStrategy { Id = nId, Name = sName, Owner = user.Name };
					return true;
				}
				case "GetStrategyNames":
				{
					List<ETServerStrategy> owned = Owned(user);
					ArrayOfInt ids = new ArrayOfInt();
					ArrayOfString names = new ArrayOfString();
					ids.AddRange(owned.Select(s => s.Id));
					names.AddRange(owned.Select(s => s.Name));
					oOut.Set("nStrategyCount", owned.Count);
					oOut.Set("lStrategyIDs", ids);
					oOut.Set("lStrategyNames", names);
					return true;
				}
				case "GetStrategies":
					oOut.Set("lStrategies", Owned(user).Select(Name).ToArray());
					return true;
				case "Subscriptions":
					oOut.Set("lStrategies", user.Subscribes.Where(Strategies.ContainsKey).Select(n => Name(Strategies[n])).ToArray());
					return true;
				case "GetStrategiesByStrategyID":
				{
					List<int> ids = oIn.Get<ArrayOfInt>("lStrategyID") ?? new List<int>();
					oOut.Set("lStrategies", ids.Where(Strategies.ContainsKey).Select(n => new ETStrategy { StrategyID = n, StrategyName = Strategies[n].Name, Owner = Strategies[n].Owner }).ToArray());
					return true;
				}
				case "RenameStrategy":
					if ((strategy = Own(user, nStrategyID, ref sError)) == null || !NameFree(user, oIn.Get<string>("sNewStrategyName"), ref sError)) return false;
					strategy.Name = oIn.Get<string>("sNewStrategyName");
					return true;
				case "SaveAccount":
					Accounts[user.Name + "|" + oIn.Get<string>("sBroker") + "|" + oIn.Get<string>("sAccountName")] = new[] { "nCurrentCash", "nCurrentBuyingPower", "nCurrentEquity", "nMargin", "nLongPositionsValue", "nShortPositionsValue" }.Select(s => oIn.Get<double>(s)).ToArray();
					return true;
				case "SavePosition":
				{
					if (Own(user, nStrategyID, ref sError) == null) return false;
					ETPosition position = new ETPosition
					{
						StrategyID = nStrategyID, BrokerName = oIn.Get<string>("sBrokerName"), AccountName = oIn.Get<string>("sAccountName"),
						Symbol = oIn.Get<string>("sSymbol"), SymbolType = oIn.Get<short>("nSymbolType"), Country = oIn.Get<string>("sCountry"), Exchange = oIn.Get<string>("sExchange"),
						FundingStyle = oIn.Get<short>("nFundingStyle"), EntryDate = oIn.Get<DateTime>("dEntryDate"), ExitDate = oIn.Get<DateTime>("dExitDate"),
						EntryPrice = oIn.Get<double>("nEntryPrice"), ExitPrice = oIn.Get<double>("nExitPrice"), EntryEquity = oIn.Get<double>("nEntryEquity"),
						CloseableQuantity = oIn.Get<float>("nCloseableQuantity"), PendingBuyQuantity = oIn.Get<float>("nPendingBuyQuantity"), PendingSellQuantity = oIn.Get<float>("nPendingSellQuantity"),
						LastExecutionPrice = oIn.Get<double>("nLastExecutionPrice"), CurrentPL = oIn.Get<double>("nCurrentPL"), RealizedPL = oIn.Get<double>("nRealizedPL")
					};
					Positions[PositionKey(position)] = new ETRecord<ETPosition> { Item = position };
					return true;
				}
				case "SaveOrder":
				{
					if (Own(user, nStrategyID, ref sError) == null) return false;
					ETOrder order = new ETOrder
					{
						StrategyID = nStrategyID, BrokerName = oIn.Get<string>("sBroker"), AccountName = oIn.Get<string>("sAccountName"), OrderNumber = oIn.Get<string>("sOrderNumber"),
						Symbol = oIn.Get<string>("sSymbol"), SymbolType = oIn.Get<short>("nSymbolType"), Country = oIn.Get<string>("sCountry"), Exchange = oIn.Get<string>("sExchange"),
						OrderDate = oIn.Get<DateTime>("dOrderDate"), OrderType = oIn.Get<short>("nOrderType"), OrderAction = oIn.Get<short>("nOrderAction"), OrderTIF = oIn.Get<short>("nTimeInForce"),
						FundingStyle = oIn.Get<short>("nFundingStyle"), OrderEvent = oIn.Get<short>("nOrderEvent"), Quantity = oIn.Get<float>("nQuantity"),
						ExecutionDate = oIn.Get<DateTime>("dExecutionDate"), ExecutionPrice = (float)oIn.Get<double>("nExecutionPrice")
					};
					string sKey = OrderKey(order);
					ETRecord<ETOrder> existing;
					order.OrderIndex = Orders.TryGetValue(sKey, out existing) ? existing.Item.OrderIndex : Orders.Count + 1;
					Orders[sKey] = new ETRecord<ETOrder> { Item = order };
					return true;
				}
				case "UploadStatus":
					if ((strategy = Own(user, nStrategyID, ref sError)) == null) return false;
					strategy.Status = oIn.Get<eUploadStatus>("nStatus");
					return true;
				case "VerifyOpenPositions":
				case "LostOpenPositions":
				{
					if (Own(user, nStrategyID, ref sError) == null) return false;
					ETPosition[] aClient = oIn.Get<ETPosition[]>("lOTPositions") ?? new ETPosition[0];
					List<ETPosition> server = Positions.Values.Where(r => !r.Simulation && IsOpen(r.Item) && r.Item.StrategyID == nStrategyID
						&& Same(r.Item.BrokerName, oIn.Get<string>("sBroker")) && Same(r.Item.AccountName, oIn.Get<string>("sAccountName"))).Select(r => r.Item).ToList();
					if (sOperation == "VerifyOpenPositions")
					{
						// Open here, and not open at the client's broker.
						oOut.Set("lAbandonedPositions", server.Where(p => !aClient.Any(c => SameSymbol(c, p))).ToArray());
					}
					else
					{
						// Open at the client's broker, and not open here.
						oOut.Set("lLostPositions", aClient.Where(c => !server.Any(p => SameSymbol(c, p))).ToArray());
					}
					return true;
				}
				case "StrategyTradeCountOfFundingStyle":
				case "StrategyTradeCountNotOfFundingStyle":
				case "StrategyTotalTradeCount":
				{
					if (!Strategies.ContainsKey(nStrategyID)) { sError = "No strategy " + nStrategyID + "."; return false; }
					IEnumerable<ETPosition> trades = Positions.Values.Where(r => !r.Simulation && r.Item.StrategyID == nStrategyID).Select(r => r.Item);
					if (sOperation == "StrategyTradeCountOfFundingStyle") trades = trades.Where(p => p.FundingStyle == oIn.Get<short>("nFundingStyle"));
					if (sOperation == "StrategyTradeCountNotOfFundingStyle") trades = trades.Where(p => p.FundingStyle != oIn.Get<short>("nFundingStyle"));
					oOut.Set("nTradeCount", trades.Count());
					return true;
				}
				case "UploadSimulation":
				{
					if (Own(user, nStrategyID, ref sError) == null) return false;
					foreach (ETOrder order in oIn.Get<ETOrder[]>("lOrders") ?? new ETOrder[0])
					{
						order.StrategyID = nStrategyID; order.BrokerName = oIn.Get<string>("sBroker"); order.AccountName = oIn.Get<string>("sAccountName");
						Orders[OrderKey(order)] = new ETRecord<ETOrder> { Item = order, Simulation = true };
					}
					foreach (ETPosition position in oIn.Get<ETPosition[]>("lPositions") ?? new ETPosition[0])
					{
						position.StrategyID = nStrategyID; position.BrokerName = oIn.Get<string>("sBroker"); position.AccountName = oIn.Get<string>("sAccountName");
						Positions[PositionKey(position)] = new ETRecord<ETPosition> { Item = position, Simulation = true };
					}
					return true;
				}
				case "DeleteSimulationRecords":
					if (Own(user, nStrategyID, ref sError) == null) return false;
					foreach (string sKey in Orders.Where(kv => kv.Value.Simulation && kv.Value.Item.StrategyID == nStrategyID).Select(kv => kv.Key).ToList()) Orders.Remove(sKey);
					foreach (string sKey in Positions.Where(kv => kv.Value.Simulation && kv.Value.Item.StrategyID == nStrategyID).Select(kv => kv.Key).ToList()) Positions.Remove(sKey);
					return true;
				case "SubscribedOrders":
				case "SubscribedOpenPositionOrders":
				{
					DateTime dAsOf = oIn.Get<DateTime>("dAsOfDate");
					IEnumerable<ETOrder> orders = Orders.Values.Where(r => !r.Simulation && user.Subscribes.Contains(r.Item.StrategyID) && r.Item.OrderDate >= dAsOf).Select(r => r.Item);
					if (sOperation == "SubscribedOpenPositionOrders")
					{
						orders = orders.Where(o => Positions.Values.Any(r => !r.Simulation && IsOpen(r.Item) && r.Item.StrategyID == o.StrategyID
							&& Same(r.Item.BrokerName, o.BrokerName) && Same(r.Item.AccountName, o.AccountName) && Same(r.Item.Symbol, o.Symbol)));
					}
					oOut.Set("lOrders", orders.OrderBy(o => o.OrderIndex).ToArray());
					return true;
				}
				case "OpenPositions":
					if (!Strategies.TryGetValue(nStrategyID, out strategy) || (strategy.Owner != user.Name && !user.Subscribes.Contains(nStrategyID)))
					{
						sError = "No strategy " + nStrategyID + " of yours or that you subscribe to.";
						return false;
					}
					oOut.Set("lPositions", PositionsAt(new[] { nStrategyID }, oIn.Get<DateTime>("dAsOf"), true));
					return true;
				case "SubscribedOpenPositions":
					oOut.Set("lPositions", PositionsAt(user.Subscribes, oIn.Get<DateTime>("dAsOf"), true));
					return true;
				case "SubscribedClosedPositions":
					oOut.Set("lPositions", PositionsAt(user.Subscribes, oIn.Get<DateTime>("dAsOf"), false));
					return true;
			}
			sError = "Unknown operation " + sOperation + ".";
			return false;
		}

		/// <summary>Open: the positions open at dAsOf; closed: those closed since dAsOf.</summary>
		private ETPosition[] PositionsAt(IEnumerable<int> strategies, DateTime dAsOf, bool bOpen)
		{
			return Positions.Values.Where(r => !r.Simulation && strategies.Contains(r.Item.StrategyID)).Select(r => r.Item)
				.Where(p => bOpen ? p.EntryDate <= dAsOf && (IsOpen(p) || p.ExitDate > dAsOf) : !IsOpen(p) && p.ExitDate >= dAsOf).ToArray();
		}

		private List<ETServerStrategy> Owned(ETUser user)
		{
			return Strategies.Values.Where(s => s.Owner == user.Name).OrderBy(s => s.Id).ToList();
		}

		private ETServerStrategy Own(ETUser user, int nStrategyID, ref string sError)
		{
			ETServerStrategy strategy;
			if (Strategies.TryGetValue(nStrategyID, out strategy) && strategy.Owner == user.Name) return strategy;
			sError = "No strategy " + nStrategyID + " of yours.";
			return null;
		}

		private bool NameFree(ETUser user, string sName, ref string sError)
		{
			if (string.IsNullOrEmpty(sName)) { sError = "A strategy needs a name."; return false; }
			if (Owned(user).Any(s => Same(s.Name, sName))) { sError = "You have a strategy named " + sName + " already."; return false; }
			return true;
		}

		private static CStrategyName Name(ETServerStrategy s)
		{
			return new CStrategyName { StrategyID = s.Id, StrategyName = s.Name };
		}

		private static bool IsOpen(ETPosition p)
		{
			return p.CloseableQuantity != 0;
		}

		private static bool Same(string a, string b)
		{
			return string.Equals(a ?? "", b ?? "", StringComparison.OrdinalIgnoreCase);
		}

		private static bool SameSymbol(ETPosition a, ETPosition b)
		{
			return Same(a.Symbol, b.Symbol) && a.SymbolType == b.SymbolType && Same(a.Country, b.Country) && Same(a.Exchange, b.Exchange);
		}

		private static string PositionKey(ETPosition p)
		{
			return string.Join("|", p.StrategyID, p.BrokerName, p.AccountName, p.Symbol, p.SymbolType, p.Country, p.Exchange);
		}

		private static string OrderKey(ETOrder o)
		{
			return string.Join("|", o.StrategyID, o.BrokerName, o.AccountName, o.OrderNumber);
		}
	}

	/// <summary>The named fields of a request or reply body.</summary>
	internal class Fields
	{
		private readonly object moBody;

		public Fields(object oBody)
		{
			moBody = oBody;
		}

		public bool Has(string sName)
		{
			return moBody != null && moBody.GetType().GetField(sName) != null;
		}

		public T Get<T>(string sName)
		{
			FieldInfo field = moBody == null ? null : moBody.GetType().GetField(sName);
			object oValue = field == null ? null : field.GetValue(moBody);
			return oValue == null ? default(T) : (T)oValue;
		}

		public void Set(string sName, object oValue)
		{
			FieldInfo field = moBody.GetType().GetField(sName);
			if (field != null) field.SetValue(moBody, oValue);
		}
	}

	[ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple, IncludeExceptionDetailInFaults = true, Namespace = "http://dravono.com/")]
	public class ETWebServiceService : ETWebServiceSoap
	{
		private readonly ETWebServiceHost moHost;

		public ETWebServiceService(ETWebServiceHost host)
		{
			moHost = host;
		}

		/// <summary>The reply message of an operation, its body filled by the host from the request's body.</summary>
		private T Reply<T>(object oRequestBody) where T : new()
		{
			FieldInfo fBody = typeof(T).GetField("Body");
			object oReplyBody = Activator.CreateInstance(fBody.FieldType);
			string sOperation = typeof(T).Name.Substring(0, typeof(T).Name.Length - "Response".Length);
			moHost.Answer(sOperation, new Fields(oRequestBody), new Fields(oReplyBody));
			T reply = new T();
			fBody.SetValue(reply, oReplyBody);
			return reply;
		}

		public EliteTraderNewStrategyResponse EliteTraderNewStrategy(EliteTraderNewStrategyRequest request) { return Reply<EliteTraderNewStrategyResponse>(request.Body); }
		public NewStrategyResponse NewStrategy(NewStrategyRequest request) { return Reply<NewStrategyResponse>(request.Body); }
		public EliteTraderGetStrategyNamesResponse EliteTraderGetStrategyNames(EliteTraderGetStrategyNamesRequest request) { return Reply<EliteTraderGetStrategyNamesResponse>(request.Body); }
		public GetStrategyNamesResponse GetStrategyNames(GetStrategyNamesRequest request) { return Reply<GetStrategyNamesResponse>(request.Body); }
		public EliteTraderGetStrategiesResponse EliteTraderGetStrategies(EliteTraderGetStrategiesRequest request) { return Reply<EliteTraderGetStrategiesResponse>(request.Body); }
		public GetStrategiesResponse GetStrategies(GetStrategiesRequest request) { return Reply<GetStrategiesResponse>(request.Body); }
		public GetStrategiesByStrategyIDResponse GetStrategiesByStrategyID(GetStrategiesByStrategyIDRequest request) { return Reply<GetStrategiesByStrategyIDResponse>(request.Body); }
		public EliteTraderRenameStrategyResponse EliteTraderRenameStrategy(EliteTraderRenameStrategyRequest request) { return Reply<EliteTraderRenameStrategyResponse>(request.Body); }
		public RenameStrategyResponse RenameStrategy(RenameStrategyRequest request) { return Reply<RenameStrategyResponse>(request.Body); }
		public EliteTraderSaveAccountResponse EliteTraderSaveAccount(EliteTraderSaveAccountRequest request) { return Reply<EliteTraderSaveAccountResponse>(request.Body); }
		public SaveAccountResponse SaveAccount(SaveAccountRequest request) { return Reply<SaveAccountResponse>(request.Body); }
		public EliteTraderSavePositionResponse EliteTraderSavePosition(EliteTraderSavePositionRequest request) { return Reply<EliteTraderSavePositionResponse>(request.Body); }
		public SavePositionResponse SavePosition(SavePositionRequest request) { return Reply<SavePositionResponse>(request.Body); }
		public EliteTraderSaveOrder3Response EliteTraderSaveOrder3(EliteTraderSaveOrder3Request request) { return Reply<EliteTraderSaveOrder3Response>(request.Body); }
		public SaveOrderResponse SaveOrder(SaveOrderRequest request) { return Reply<SaveOrderResponse>(request.Body); }
		public UploadStatusResponse UploadStatus(UploadStatusRequest request) { return Reply<UploadStatusResponse>(request.Body); }
		public EliteTraderVerifyOpenPositionsResponse EliteTraderVerifyOpenPositions(EliteTraderVerifyOpenPositionsRequest request) { return Reply<EliteTraderVerifyOpenPositionsResponse>(request.Body); }
		public VerifyOpenPositionsResponse VerifyOpenPositions(VerifyOpenPositionsRequest request) { return Reply<VerifyOpenPositionsResponse>(request.Body); }
		public LostOpenPositionsResponse LostOpenPositions(LostOpenPositionsRequest request) { return Reply<LostOpenPositionsResponse>(request.Body); }
		public EliteTraderStrategyTradeCountOfFundingStyleResponse EliteTraderStrategyTradeCountOfFundingStyle(EliteTraderStrategyTradeCountOfFundingStyleRequest request) { return Reply<EliteTraderStrategyTradeCountOfFundingStyleResponse>(request.Body); }
		public StrategyTradeCountOfFundingStyleResponse StrategyTradeCountOfFundingStyle(StrategyTradeCountOfFundingStyleRequest request) { return Reply<StrategyTradeCountOfFundingStyleResponse>(request.Body); }
		public EliteTraderStrategyTradeCountNotOfFundingStyleResponse EliteTraderStrategyTradeCountNotOfFundingStyle(EliteTraderStrategyTradeCountNotOfFundingStyleRequest request) { return Reply<EliteTraderStrategyTradeCountNotOfFundingStyleResponse>(request.Body); }
		public StrategyTradeCountNotOfFundingStyleResponse StrategyTradeCountNotOfFundingStyle(StrategyTradeCountNotOfFundingStyleRequest request) { return Reply<StrategyTradeCountNotOfFundingStyleResponse>(request.Body); }
		public EliteTraderStrategyTotalTradeCountResponse EliteTraderStrategyTotalTradeCount(EliteTraderStrategyTotalTradeCountRequest request) { return Reply<EliteTraderStrategyTotalTradeCountResponse>(request.Body); }
		public StrategyTotalTradeCountResponse StrategyTotalTradeCount(StrategyTotalTradeCountRequest request) { return Reply<StrategyTotalTradeCountResponse>(request.Body); }
		public UploadSimulationResponse UploadSimulation(UploadSimulationRequest request) { return Reply<UploadSimulationResponse>(request.Body); }
		public EliteTraderDeleteSimulationRecordsResponse EliteTraderDeleteSimulationRecords(EliteTraderDeleteSimulationRecordsRequest request) { return Reply<EliteTraderDeleteSimulationRecordsResponse>(request.Body); }
		public DeleteSimulationRecordsResponse DeleteSimulationRecords(DeleteSimulationRecordsRequest request) { return Reply<DeleteSimulationRecordsResponse>(request.Body); }
		public SubscribedOpenPositionOrdersResponse SubscribedOpenPositionOrders(SubscribedOpenPositionOrdersRequest request) { return Reply<SubscribedOpenPositionOrdersResponse>(request.Body); }
		public SubscribedOrdersResponse SubscribedOrders(SubscribedOrdersRequest request) { return Reply<SubscribedOrdersResponse>(request.Body); }
		public OpenPositionsResponse OpenPositions(OpenPositionsRequest request) { return Reply<OpenPositionsResponse>(request.Body); }
		public SubscribedOpenPositionsResponse SubscribedOpenPositions(SubscribedOpenPositionsRequest request) { return Reply<SubscribedOpenPositionsResponse>(request.Body); }
		public SubscribedClosedPositionsResponse SubscribedClosedPositions(SubscribedClosedPositionsRequest request) { return Reply<SubscribedClosedPositionsResponse>(request.Body); }
		public SubscriptionsResponse Subscriptions(SubscriptionsRequest request) { return Reply<SubscriptionsResponse>(request.Body); }
	}
}
