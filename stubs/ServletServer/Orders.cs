// Stands in for the back office's order servlets (OrderConstants.URL_ADD_ORDER and URL_EDIT_ORDER):
// it keeps each order it is sent, under an order id and number of its own, and applies an edit to the
// order it names.
using System.Collections.Generic;
using System.Linq;
using Constants;

namespace ServletServer
{
    public partial class Server
    {
        /// <summary>The orders it holds by order id: the names and values last sent for each.</summary>
        public readonly Dictionary<string, Dictionary<string, string>> Orders = new Dictionary<string, Dictionary<string, string>>();

        private int mintLastOrderId;

        private IEnumerable<string[]> AddOrder(ServletRequest request)
        {
            var order = Fields(request);
            lock (Orders)
            {
                string id = (++mintLastOrderId).ToString();
                order[OrderBean.f_Id] = id;
                order[OrderBean.f_OrderNumber] = id;
                Orders[id] = order;
                yield return new[] { General.SUCCESS_FLAG, "Order " + id + " added" };
            }
        }

        private IEnumerable<string[]> EditOrder(ServletRequest request)
        {
            string id = request[OrderBean.f_Id] ?? "";
            lock (Orders)
            {
                if (!Orders.TryGetValue(id, out var order))
                {
                    yield return Failure("No order " + id + " to modify");
                    yield break;
                }
                foreach (var field in Fields(request).Where(f => f.Key != OrderBean.f_OrderNumber))
                    order[field.Key] = field.Value;
                yield return new[] { General.SUCCESS_FLAG, "Order " + id + " modified" };
            }
        }

        // The named pairs of a request (the callers post "" names in unused slots).
        private static Dictionary<string, string> Fields(ServletRequest request)
        {
            var fields = new Dictionary<string, string>();
            foreach (var pair in request.Pairs.Where(p => p.Key != ""))
                fields[pair.Key] = pair.Value;
            return fields;
        }
    }
}
