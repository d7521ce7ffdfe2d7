namespace DrareDor
{
    /// <summary>
    /// Kind of store account; StoreEntity.MemberTypeText holds the text of each value in this order.
    /// </summary>
    public enum MemberType
    {
        HeadOffice = 0, // 總部
        Formal = 1,     // 正式
        Business = 2,   // 業務
        Trial = 3       // 試用
    }
}
