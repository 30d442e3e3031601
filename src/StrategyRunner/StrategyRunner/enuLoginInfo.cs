/*
 * Names which login credential is meant: enuNirvanaID, enuPassword, or both.
 */
namespace StrategyRunner {
    public enum enuLoginInfo {
        
        enuNirvanaID,
        
        enuPassword,
        
        enuBoth,
    }
}
