/*
 * cResource.GetTextW uses each member's name as the resource key, so renaming a member changes its
 * text.
 */
namespace PlusResource
{
    /// <summary>Ids of the web texts.</summary>
    public enum ResTextWeb
    {
        SecurePayment,
        TEmailforgotpasswordinstructions,
        TEmailSentSuccessfully,
        TEmailTransactionFailed,
        TInquiryForgotpassword,
        TPConfirmPasswordChange,
        TPlusWebFormSubmitterName
    }
}
