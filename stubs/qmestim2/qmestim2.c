/*
 * qmestim2: native stand-in for the Windows library qmestim2.dll, which is not available.
 * Own code, written from its callers (002 modQMEstimator.wml_estimate, 005 QMEstimator.pf_wml)
 * and from the model they name. Built as libqmestim2.so, the name Mono tries for "qmestim2.dll".
 *
 * wml_estimate returns Warm's weighted maximum-likelihood estimate of theta for one respondent
 * under Samejima's graded-response model. Item i has slope a[i], numCats[i] categories and
 * numCats[i] - 1 ascending thresholds (all items' thresholds concatenated in item order), and the
 * respondent's zero-based category resp[i]. P(X >= k) = 1 / (1 + exp(-a (theta - b_k))).
 * The estimate solves dlogL/dtheta + J / (2 I) = 0 (I = test information,
 * J = sum of P' P'' / P over items and categories) inside [ax, bx]; where several roots or
 * none exist, the point of [ax, bx] with the highest weighted likelihood is taken.
 * cx is the tolerance on theta; callers pass 0, which means the default 1e-10.
 * An item whose category is outside 0 .. numCats - 1 counts as unanswered.
 */
#include <math.h>

#define GRID 400

/* P(X >= k) and its complement, each computed without cancellation. */
static void logistic(double x, double *s, double *q)
{
    double e = exp(-fabs(x));
    *s = (x >= 0) ? 1.0 / (1.0 + e) : e / (1.0 + e);
    *q = (x >= 0) ? e / (1.0 + e) : 1.0 / (1.0 + e);
}

/* Score function of the weighted likelihood at theta. */
static double wml_score(double theta, const int *resp, const int *numCats, const double *a,
                        const double *b, int nItems)
{
    double dl = 0.0, info = 0.0, j = 0.0;
    int i, k, off = 0;

    for (i = 0; i < nItems; i++) {
        int m = numCats[i];
        if (resp[i] >= 0 && resp[i] < m) /* otherwise unanswered */
            for (k = 0; k < m; k++) {
                /* boundaries k (lower) and k + 1 (upper) of category k; 0 and m are fixed */
                double s0 = 1, q0 = 0, s1 = 0, q1 = 1, p, d1, d2;
                if (k > 0) logistic(a[i] * (theta - b[off + k - 1]), &s0, &q0);
                if (k < m - 1) logistic(a[i] * (theta - b[off + k]), &s1, &q1);
                p = (s0 >= 0.5) ? q1 - q0 : s0 - s1;
                if (p < 1e-300) p = 1e-300;
                d1 = a[i] * (s0 * q0 - s1 * q1);
                d2 = a[i] * a[i] * (s0 * q0 * (q0 - s0) - s1 * q1 * (q1 - s1));
                if (k == resp[i]) dl += d1 / p;
                info += d1 * d1 / p;
                j += d1 * d2 / p;
            }
        if (m > 1) off += m - 1;
    }
    return (info > 0) ? dl + j / (2.0 * info) : dl;
}

double wml_estimate(double ax, double bx, double cx, int prevRespCat[], int numRespCats[],
                    double slopes[], double thresholds[], int nItems)
{
    double tol = (cx > 0) ? cx : 1e-10;
    double h, f, fPrev, logW = 0.0, best, bestLogW = 0.0;
    int i, used = 0;

    for (i = 0; i < nItems; i++)
        if (prevRespCat[i] >= 0 && prevRespCat[i] < numRespCats[i]) used++;
    if (used == 0 || !(bx > ax)) return (ax + bx) / 2.0; /* nothing to estimate from */

    /* Walk a grid, integrating the score into the log weighted likelihood; each sign change
       from + to - is a local maximum, refined by bisection. Start at ax as a candidate. */
    h = (bx - ax) / GRID;
    best = ax;
    fPrev = wml_score(ax, prevRespCat, numRespCats, slopes, thresholds, nItems);
    for (i = 1; i <= GRID; i++) {
        double lo = ax + (i - 1) * h, hi = ax + i * h, x = hi, logX;
        f = wml_score(hi, prevRespCat, numRespCats, slopes, thresholds, nItems);
        if (fPrev > 0 && f <= 0) {
            while (hi - lo > tol) {
                x = (lo + hi) / 2.0;
                if (wml_score(x, prevRespCat, numRespCats, slopes, thresholds, nItems) > 0) lo = x;
                else hi = x;
            }
            x = (lo + hi) / 2.0;
            /* log weighted likelihood at x, the score falling linearly from fPrev to 0 */
            logX = logW + fPrev * (x - (ax + (i - 1) * h)) / 2.0;
            if (logX > bestLogW) { best = x; bestLogW = logX; }
        }
        logW += (fPrev + f) * h / 2.0;
        fPrev = f;
    }
    if (logW > bestLogW) best = bx;
    return best;
}
