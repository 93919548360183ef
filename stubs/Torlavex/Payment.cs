// Stand-in for the vendor's billing service (Torlavex SDK, not available here): no shop server
// stands behind it. It offers the pay types and goods put into PayTypes and Goods (none unless a
// test adds some), makes no orders and never takes a payment: every purchase ends unpaid.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media;

namespace Torlavex.AppBase
{
    public class PayTypeInfo
    {
        public Torlavex.AppBase.Pay.PayType PayType { get; set; }
    }
}

namespace Torlavex.AppBase.Pay
{
    public enum PayType
    {
        Wechat,
        Ali,
        Apple,
    }

    public enum VipType
    {
        Month,
        Quarter,
        Year,
        Ever,
    }

    public class GoodsInfo
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string OrgName { get; set; }
        public string Desc1 { get; set; }
        public string Desc2 { get; set; }
        public string Desc3 { get; set; }
        public string Unit { get; set; }
        public decimal Price { get; set; }
        public decimal OrgPrice { get; set; }
        public bool Recommended { get; set; }
        public VipType VipType { get; set; }
    }

    public class OrderInfo
    {
        public string GoodsId { get; set; }
        public PayType PayType { get; set; }
        public decimal Price { get; set; }
    }

    public class QrcodeOrderInfo
    {
        public ImageSource QrcodeImage { get; set; }
    }

    public class PaymentService
    {
        public List<PayTypeInfo> PayTypes { get; } = new List<PayTypeInfo>();
        public List<GoodsInfo> Goods { get; } = new List<GoodsInfo>();

        public List<PayTypeInfo> GetAllPayTypes()
        {
            return PayTypes.ToList();
        }

        /// <summary>The offered goods whose Id is among ids, in the order offered.</summary>
        public Task<GoodsInfo[]> GetGoodsByIdsAsync(string[] ids)
        {
            return Task.FromResult(Goods.Where(g => ids.Contains(g.Id)).ToArray());
        }

        /// <summary>No shop server makes the order: fails, as an unreachable server would.</summary>
        public Task<QrcodeOrderInfo> CreateQrcodeOrderAsync(OrderInfo order, Window owner)
        {
            return Task.FromException<QrcodeOrderInfo>(new InvalidOperationException("No payment service: the order cannot be made."));
        }

        /// <summary>No payment is taken: answers false (unpaid).</summary>
        public Task<bool> OpenPayWindowAsync(OrderInfo order, Window owner)
        {
            return Task.FromResult(false);
        }
    }
}
