namespace PlusClientData.VERAService {
    /// <summary>The single-sign-on token for the e-signing site; ResetCode is the one-time code in its address.</summary>
    public class Token {
        public string ResetCode { get; set; }
    }
}
