/*
 * Stand-in for REFPROP.DLL, the native Windows fluid-property library that 003_MidPointCalcLibVB
 * (clsRefProp8) and 004_PerfdllNet (clsRefrigProps) call through P/Invoke. It cannot be had here,
 * so this file exports the entry points those callers use, with the same names and argument
 * lists (every argument a pointer; strings NUL-terminated; trailing length arguments ignored),
 * and computes every property from a small model of its own:
 *   - Peng-Robinson cubic equation of state with van der Waals mixing rules (kij = 0) and a
 *     Peneloux volume shift (from the Rackett factor estimated from the acentric factor);
 *   - ideal-gas heat capacity cp0(T) = c300 + c1 (T - 300 K) per fluid (rounded estimates);
 *   - fluid data: molar mass, critical temperature and pressure, acentric factor (general
 *     physical data); blends at their nominal mass compositions, converted to mole fractions;
 *   - bubble and dew points from equal fugacities (successive substitution on K-values),
 *     TP/PH/PS/TS flashes, and a simple corresponding-states estimate of transport properties.
 * Units as the callers expect: T K, p kPa, D mol/L, h J/mol, s and cp J/(mol K), wm g/mol.
 * Reference state "ASH" (the only one the callers ask for): h = 0 and s = 0 for the saturated
 * liquid at -40 C.
 * Fluid files need not exist: names are matched case-insensitively, with or without folder or
 * extension. A single loaded fluid is pure whatever x holds; a blend's x is normalised (all zero:
 * its nominal composition). SETMIXTURE writes the blend's mole fractions into x.
 * Limits: a cubic model (saturation pressures within a few per cent, liquid densities within
 * about 5 %, the near-critical region less well); blends have no binary interaction parameters;
 * within a few kelvin of a blend's critical point saturation and flashes may fail (ierr <> 0);
 * CRITP gives a mole-averaged pseudo-critical point for blends; two-phase cv, cp and w are
 * returned as -9999980 ("undefined"); transport properties are rough estimates.
 * Build: gcc -shared -fPIC -O2 -o REFPROP.DLL refprop.c -lm (stubs/refprop/refprop.targets)
 */
#include <ctype.h>
#include <math.h>
#include <string.h>

#define RG 8.314462618 /* J/(mol K) = kPa L/(mol K) */
#define NCX 20
#define SQ2 1.4142135623730951
#define PREF 101.325
#define UNDEF (-9999980.0)

typedef struct { const char *names; double M, Tc, Pc, w, cp300, cp1, ttrp, dip; } Fluid;
static const Fluid FL[] = {
    /* names              M        Tc K     Pc kPa   omega   cp0(300) dcp0/dT  Ttrp K  dipole D */
    {" R12 ",             120.913, 385.12,  4136.1,  0.1795, 72.5,  0.060, 116.1,  0.51},
    {" R22 ",              86.468, 369.295, 4990.0,  0.2208, 56.2,  0.078, 115.73, 1.458},
    {" R32 ",              52.024, 351.255, 5782.0,  0.2769, 42.7,  0.078, 136.34, 1.978},
    {" R125 ",            120.022, 339.173, 3617.7,  0.3052, 95.0,  0.150, 172.52, 1.563},
    {" R134A ",           102.032, 374.21,  4059.28, 0.3268, 86.9,  0.155, 169.85, 2.058},
    {" R143A ",            84.041, 345.857, 3761.0,  0.2615, 78.4,  0.160, 161.34, 2.34},
    {" R123 ",            152.931, 456.831, 3661.8,  0.2819, 102.4, 0.110, 166.0,  1.356},
    {" R245FA ",          134.048, 427.16,  3651.0,  0.3776, 124.7, 0.170, 171.05, 1.549},
    {" PROPANE ",          44.096, 369.89,  4251.2,  0.1521, 73.9,  0.200, 85.53,  0.084},
    {" ISOBUTAN ",         58.122, 407.81,  3629.0,  0.184,  97.0,  0.275, 113.73, 0.132},
    {" BUTANE ",           58.122, 425.125, 3796.0,  0.201,  98.9,  0.260, 134.9,  0.05},
    {" CO2 ",              44.0098, 304.128, 7377.3,  0.2239, 37.2,  0.041, 216.59, 0.0},
    {" AMMONIA ",          17.0303, 405.4,  11333.0, 0.2560, 35.7,  0.030, 195.5,  1.47},
    {" R115 ",            154.466, 353.1,   3129.0,  0.248,  110.0, 0.130, 173.75, 0.52},
    {" R152A ",            66.051, 386.411, 4516.75, 0.2752, 68.0,  0.140, 154.56, 2.262},
    {" R124 ",            136.476, 395.425, 3624.3,  0.2881, 101.0, 0.130, 74.0,   1.469},
    {" R142B ",           100.495, 410.26,  4055.0,  0.2321, 89.5,  0.140, 142.72, 2.14},
    {" R1233ZDE ",        130.496, 439.6,   3623.7,  0.3025, 108.0, 0.150, 195.15, 1.44},
    {" R1234YF ",         114.042, 367.85,  3382.2,  0.276,  101.5, 0.170, 122.77, 2.48},
    {" R1234ZEE R1234ZE ", 114.042, 382.513, 3634.9, 0.313,  100.0, 0.170, 169.0,  1.44},
};
#define NFL ((int)(sizeof FL / sizeof FL[0]))

/* blends: components and nominal mass percentages */
typedef struct { const char *name; int n; const char *comp[5]; double mass[5]; } Blend;
static const Blend BL[] = {
    {"R404A", 3, {"R125", "R143A", "R134A"}, {44, 52, 4}},
    {"R407A", 3, {"R32", "R125", "R134A"}, {20, 40, 40}},
    {"R407C", 3, {"R32", "R125", "R134A"}, {23, 25, 52}},
    {"R407F", 3, {"R32", "R125", "R134A"}, {30, 30, 40}},
    {"R407H", 3, {"R32", "R125", "R134A"}, {32.5, 15, 52.5}},
    {"R410A", 2, {"R32", "R125"}, {50, 50}},
    {"R417A", 3, {"R125", "R134A", "BUTANE"}, {46.6, 50, 3.4}},
    {"R422A", 3, {"R125", "R134A", "ISOBUTAN"}, {85.1, 11.5, 3.4}},
    {"R422D", 3, {"R125", "R134A", "ISOBUTAN"}, {65.1, 31.5, 3.4}},
    {"R427A", 4, {"R32", "R125", "R143A", "R134A"}, {15, 25, 10, 50}},
    {"R448A", 5, {"R32", "R125", "R1234YF", "R134A", "R1234ZEE"}, {26, 26, 20, 21, 7}},
    {"R449A", 4, {"R32", "R125", "R1234YF", "R134A"}, {24.3, 24.7, 25.3, 25.7}},
    {"R450A", 2, {"R134A", "R1234ZEE"}, {42, 58}},
    {"R452A", 3, {"R32", "R125", "R1234YF"}, {11, 59, 30}},
    {"R452B", 3, {"R32", "R125", "R1234YF"}, {67, 7, 26}},
    {"R454A", 2, {"R32", "R1234YF"}, {35, 65}},
    {"R454B", 2, {"R32", "R1234YF"}, {68.9, 31.1}},
    {"R454C", 2, {"R32", "R1234YF"}, {21.5, 78.5}},
    {"R455A", 3, {"CO2", "R32", "R1234YF"}, {3, 21.5, 75.5}},
    {"R502", 2, {"R22", "R115"}, {48.8, 51.2}},
    {"R401A", 3, {"R22", "R152A", "R124"}, {53, 13, 34}},
    {"R401B", 3, {"R22", "R152A", "R124"}, {61, 11, 28}},
    {"R402A", 3, {"R125", "PROPANE", "R22"}, {60, 2, 38}},
    {"R402B", 3, {"R125", "PROPANE", "R22"}, {38, 2, 60}},
    {"R408A", 3, {"R125", "R143A", "R22"}, {7, 46, 47}},
    {"R409A", 3, {"R22", "R124", "R142B"}, {60, 25, 15}},
    {"R507A", 2, {"R125", "R143A"}, {50, 50}},
    {"R513A", 2, {"R1234YF", "R134A"}, {44, 56}},
};
#define NBL ((int)(sizeof BL / sizeof BL[0]))

/* ------------------------------------------------------------------ state */
typedef struct { int n; int id[NCX]; double h0, s0; } Sys; /* components, mixture ref offsets */
static Sys L;                          /* what SETUP / SETFLUIDS / SETMIXTURE loaded */
static double xdef[NCX];               /* composition used when the caller's x is all zero */
static double fh[NFL], fs[NFL];        /* per-fluid ideal-gas offsets for the reference state */
static int fref[NFL];                  /* 1 once the offsets are made */

static void msg(char *herr, const char *m) /* never past the caller's string */
{
    if (!herr) return;
    size_t n = strlen(herr), k = strlen(m);
    memcpy(herr, m, k < n ? k : n);
    for (size_t i = k; i < n; i++) herr[i] = ' ';
}

/* ------------------------------------------------------------ model core */
static double fb(int i) { return 0.07780 * RG * FL[i].Tc / FL[i].Pc; }
static double fc(int i) { return 0.50033 * RG * FL[i].Tc / FL[i].Pc * (0.25969 - (0.29056 - 0.08775 * FL[i].w)); }
static double fm(int i) { double w = FL[i].w; return 0.37464 + 1.54226 * w - 0.26992 * w * w; }

typedef struct { double T, a, da, d2a, b, c, g, sa[NCX]; } Mp; /* PR parameters at T, x */
static void mp_set(Mp *m, const Sys *s, const double *x, double T)
{
    double g = 0, dg = 0, d2g = 0;
    m->T = T; m->b = m->c = 0;
    for (int i = 0; i < s->n; i++) {
        int k = s->id[i];
        double sac = sqrt(0.45724) * RG * FL[k].Tc / sqrt(FL[k].Pc), mi = fm(k), rt = sqrt(T / FL[k].Tc);
        m->sa[i] = sac * (1 + mi * (1 - rt));
        g += x[i] * m->sa[i];
        dg -= x[i] * sac * mi * rt / (2 * T);
        d2g += x[i] * sac * mi * rt / (4 * T * T);
        m->b += x[i] * fb(k);
        m->c += x[i] * fc(k);
    }
    m->g = g; m->a = g * g; m->da = 2 * g * dg; m->d2a = 2 * dg * dg + 2 * g * d2g;
}

/* roots Z > B of the PR cubic at P, ascending; returns their number */
static int zroots(const Mp *m, double P, double *z)
{
    double T = m->T, A = m->a * P / (RG * RG * T * T), B = m->b * P / (RG * T);
    double c2 = -(1 - B), c1 = A - 3 * B * B - 2 * B, c0 = -(A * B - B * B - B * B * B);
    double q = (c2 * c2 - 3 * c1) / 9, r = (2 * c2 * c2 * c2 - 9 * c2 * c1 + 27 * c0) / 54, rt[3];
    int n, k = 0;
    if (r * r < q * q * q) {
        double th = acos(r / sqrt(q * q * q)), sq = -2 * sqrt(q);
        rt[0] = sq * cos(th / 3) - c2 / 3;
        rt[1] = sq * cos((th + 2 * M_PI) / 3) - c2 / 3;
        rt[2] = sq * cos((th - 2 * M_PI) / 3) - c2 / 3;
        n = 3;
    } else {
        double a = -copysign(cbrt(fabs(r) + sqrt(r * r - q * q * q)), r);
        rt[0] = a + (a != 0 ? q / a : 0) - c2 / 3;
        n = 1;
    }
    for (int i = 0; i < n; i++) {
        double Z = rt[i];
        for (int j = 0; j < 3; j++) {
            double f = ((Z + c2) * Z + c1) * Z + c0, d = (3 * Z + 2 * c2) * Z + c1;
            if (d != 0) Z -= f / d;
        }
        if (Z > B) z[k++] = Z;
    }
    for (int i = 0; i < k; i++)
        for (int j = i + 1; j < k; j++)
            if (z[j] < z[i]) { double t = z[i]; z[i] = z[j]; z[j] = t; }
    return k;
}

static double gres(const Mp *m, double P, double Z) /* residual Gibbs energy / RT */
{
    double A = m->a * P / (RG * RG * m->T * m->T), B = m->b * P / (RG * m->T);
    return Z - 1 - log(Z - B) - A / (2 * SQ2 * B) * log((Z + (1 + SQ2) * B) / (Z + (1 - SQ2) * B));
}

/* molar volume (PR scale) at T,P: kind 1 liquid root, 2 vapour root, 0 stable root */
static int vol(const Mp *m, double P, int kind, double *v)
{
    double z[3];
    int k = zroots(m, P, z);
    if (k == 0) return 1;
    double Z = kind == 1 ? z[0] : z[k - 1];
    if (kind == 0 && k > 1 && gres(m, P, z[0]) < gres(m, P, z[k - 1])) Z = z[0];
    *v = Z * RG * m->T / P;
    return 0;
}

static void lnphi(const Mp *m, const Sys *s, double P, double v, double *lp)
{
    double T = m->T, Z = P * v / (RG * T), A = m->a * P / (RG * RG * T * T), B = m->b * P / (RG * T);
    double Lg = log((Z + (1 + SQ2) * B) / (Z + (1 - SQ2) * B));
    for (int i = 0; i < s->n; i++) {
        double bb = fb(s->id[i]) / m->b;
        lp[i] = bb * (Z - 1) - log(Z - B) - A / (2 * SQ2 * B) * (2 * m->sa[i] / m->g - bb) * Lg;
    }
}

typedef struct { double T, P, v, D, h, s, e, cv, cp, w, hjt; } St;

/* all properties at T and PR volume v (true volume v - c) */
static void props(const Sys *s, const double *x, const Mp *m, double v, St *o)
{
    double T = m->T, a = m->a, b = m->b, hi = s->h0, si = s->s0, cp0 = 0, M = 0;
    for (int i = 0; i < s->n; i++) {
        const Fluid *F = &FL[s->id[i]];
        double dt = T - 300;
        cp0 += x[i] * (F->cp300 + F->cp1 * dt);
        hi += x[i] * (F->cp300 * dt + F->cp1 / 2 * dt * dt + fh[s->id[i]]);
        si += x[i] * ((F->cp300 - 300 * F->cp1) * log(T / 300) + F->cp1 * dt + fs[s->id[i]]);
        if (x[i] > 0) si -= RG * x[i] * log(x[i]);
        M += x[i] * F->M;
    }
    double den = v * v + 2 * b * v - b * b, k = 1 / (2 * SQ2 * b);
    double Lg = log((v + (1 + SQ2) * b) / (v + (1 - SQ2) * b));
    double P = RG * T / (v - b) - a / den;
    double ures = (T * m->da - a) * k * Lg, sres = RG * log((v - b) / v) + m->da * k * Lg;
    double dPdT = RG / (v - b) - m->da / den, dPdv = -RG * T / ((v - b) * (v - b)) + 2 * a * (v + b) / (den * den);
    double vt = v - m->c;
    o->T = T; o->P = P; o->v = v; o->D = 1 / vt;
    o->h = hi - RG * T + ures + P * vt;
    o->s = si - RG * log(RG * T / (v * PREF)) + sres;
    o->e = o->h - P * vt;
    o->cv = cp0 - RG + T * m->d2a * k * Lg;
    o->cp = o->cv - T * dPdT * dPdT / dPdv;
    o->w = -vt * vt * dPdv * o->cp / o->cv > 0 ? sqrt(-vt * vt * dPdv * o->cp / o->cv / (M / 1000)) : 0;
    o->hjt = (T * (-dPdT / dPdv) - vt) / o->cp;
}

static void state(const Sys *s, const double *x, double T, double v, St *o)
{
    Mp m;
    mp_set(&m, s, x, T);
    props(s, x, &m, v, o);
}

/* --------------------------------------------------------- saturation */
/* pure fluid: vapour pressure at T, Newton on ln p with the fugacity difference */
static int satT1(const Sys *s, double T, double *P, double *vl, double *vv)
{
    const Fluid *F = &FL[s->id[0]];
    double x1 = 1, lp = log(F->Pc) + 5.373 * (1 + F->w) * (1 - F->Tc / T), lo = -1e30, hi = 1e30, z[3], f1[1], f2[1];
    Mp m;
    if (T >= F->Tc || T <= 0) return 1;
    mp_set(&m, s, &x1, T);
    for (int it = 0; it < 300; it++) {
        double p = exp(lp);
        int k = zroots(&m, p, z);
        if (k >= 2 && z[k - 1] - z[0] > 1e-10) {
            double l = z[0] * RG * T / p, g = z[k - 1] * RG * T / p;
            lnphi(&m, s, p, l, f1);
            lnphi(&m, s, p, g, f2);
            double f = f1[0] - f2[0];
            if (fabs(f) < 1e-12) { *P = p; *vl = l; *vv = g; return 0; }
            if (f > 0) lo = lp; else hi = lp;
            double st = -f / (z[0] - z[k - 1]);
            if (st > 0.5) st = 0.5;
            if (st < -0.5) st = -0.5;
            lp += st;
            if ((lp <= lo || lp >= hi) && lo > -1e29 && hi < 1e29) lp = (lo + hi) / 2;
        } else {
            if (k < 1) return 2;
            if (z[0] * RG * T / p < 3.9514 * m.b) hi = lp; else lo = lp;
            lp = (lo > -1e29 && hi < 1e29) ? (lo + hi) / 2 : lp + (hi < 1e29 ? -0.2 : 0.2);
        }
        if (hi - lo < 1e-14) break;
    }
    return 2;
}

/* Wilson K-value estimate */
static double wilson(int k, double T, double P)
{
    return FL[k].Pc / P * exp(5.373 * (1 + FL[k].w) * (1 - FL[k].Tc / T));
}

/* mixture bubble (kph 1: z is the liquid) or dew (kph 2: z is the vapour) pressure at T.
   K holds K-values in and out (K[0] <= 0: start from Wilson). */
static int satTm(const Sys *s, const double *z, double T, int kph, double *P, double *xl, double *xv,
                 double *vl, double *vv, double *K, double f0)
{
    int n = s->n;
    double p = 0, lpl[NCX], lpv[NCX];
    Mp ml, mv;
    if (K[0] <= 0 || *P <= 0) {
        double sum = 0;
        for (int i = 0; i < n; i++) {
            double ps = wilson(s->id[i], T, 1.0);
            sum += kph == 1 ? z[i] * ps : z[i] / ps;
        }
        p = (kph == 1 ? sum : 1 / sum) * f0;
        for (int i = 0; i < n; i++) K[i] = wilson(s->id[i], T, p);
    } else p = *P;
    for (int it = 0; it < 300; it++) {
        double S = 0, err = 0, kmax = 0;
        for (int i = 0; i < n; i++) {
            if (kph == 1) { xl[i] = z[i]; xv[i] = K[i] * z[i]; S += xv[i]; }
            else { xv[i] = z[i]; xl[i] = z[i] / K[i]; S += xl[i]; }
        }
        for (int i = 0; i < n; i++) { if (kph == 1) xv[i] /= S; else xl[i] /= S; }
        mp_set(&ml, s, xl, T);
        mp_set(&mv, s, xv, T);
        if (vol(&ml, p, 1, vl) || vol(&mv, p, 2, vv)) return 2;
        lnphi(&ml, s, p, *vl, lpl);
        lnphi(&mv, s, p, *vv, lpv);
        S = 0;
        for (int i = 0; i < n; i++) {
            double kn = exp(lpl[i] - lpv[i]);
            err += fabs(kn - K[i]) / kn;
            K[i] = kn;
            S += kph == 1 ? z[i] * kn : z[i] / kn;
            if (fabs(log(kn)) > kmax) kmax = fabs(log(kn));
        }
        if (kmax < 1e-5) return 3; /* trivial solution: near or above the critical point */
        double f = kph == 1 ? S : 1 / S;
        if (f > 2) f = 2;
        if (f < 0.5) f = 0.5;
        p *= f;
        err += fabs(S - 1);
        if (err < 1e-11) {
            for (int i = 0; i < n; i++) {
                if (kph == 1) xv[i] = K[i] * z[i]; else xl[i] = z[i] / K[i];
            }
            *P = p;
            return 0;
        }
    }
    return 2;
}

static double tcmix(const Sys *s, const double *z, double *pc)
{
    double t = 0, p = 0;
    for (int i = 0; i < s->n; i++) { t += z[i] * FL[s->id[i]].Tc; p += z[i] * FL[s->id[i]].Pc; }
    if (pc) *pc = p;
    return t;
}

/* saturation at T for any system; xl/xv/vl/vv of the two coexisting phases */
static int satT(const Sys *s, const double *z, double T, int kph, double *P, double *xl, double *xv,
                double *vl, double *vv, double *K)
{
    double Kl[NCX] = {0};
    if (s->n == 1) { xl[0] = xv[0] = 1; return satT1(s, T, P, vl, vv); }
    double tmax = 0, tc = tcmix(s, z, 0);
    for (int i = 0; i < s->n; i++) if (FL[s->id[i]].Tc > tmax) tmax = FL[s->id[i]].Tc;
    if (T >= tmax || T > tc + 8) return 1; /* well above the critical region: no saturation */
    if (!K) K = Kl;
    int r = satTm(s, z, T, kph, P, xl, xv, vl, vv, K, 1);
    /* near the critical region a poor start slides to the trivial solution: solve at a lower
       temperature and follow the line up in small steps from there */
    for (double dT = 3; r && dT < 10 && T > 0.8 * tc; dT *= 3) {
        double p = 0, pp = 0, T0 = T - dT;
        K[0] = 0;
        r = satTm(s, z, T0, kph, &p, xl, xv, vl, vv, K, 1);
        for (int i = 1; i <= 10 && !r; i++) {
            double q = p;
            if (pp > 0) p = p * p / pp; /* extrapolated in ln p */
            pp = q;
            r = satTm(s, z, T0 + dT * i / 10, kph, &p, xl, xv, vl, vv, K, 1);
        }
        if (!r) *P = p;
    }
    return r;
}

/* saturation at P: secant on 1/T for ln p_sat(T) = ln P */
static int satP(const Sys *s, const double *z, double P, int kph, double *T, double *xl, double *xv,
                double *vl, double *vv)
{
    double Tc = 0, Pc = 0, w = 0, K[NCX] = {0}, p = 0;
    for (int i = 0; i < s->n; i++) { Tc += z[i] * FL[s->id[i]].Tc; Pc += z[i] * FL[s->id[i]].Pc; w += z[i] * FL[s->id[i]].w; }
    if (P <= 0 || (s->n == 1 && P >= Pc)) return 1;
    double u = (1 - log(P / Pc) / (5.373 * (1 + w))) / Tc, slope = -5.373 * (1 + w) * Tc, ug = -1, gg = 0;
    if (s->n == 1 && u < 1 / (0.9999 * Tc)) u = 1 / (0.9999 * Tc);
    for (int it = 0; it < 100; it++) {
        int r = satT(s, z, 1 / u, kph, &p, xl, xv, vl, vv, K);
        if (r) { /* step back toward the last good point (lower T) */
            if (ug < 0) u *= 1.02; else u = (u + ug) / 2;
            K[0] = 0;
            if (it > 20) return 2;
            continue;
        }
        double g = log(p / P);
        if (fabs(g) < 1e-11) { *T = 1 / u; return 0; }
        if (ug > 0 && u != ug && (g - gg) / (u - ug) < 0) slope = (g - gg) / (u - ug);
        ug = u; gg = g;
        double du = -g / slope;
        if (fabs(du) > 0.1 * u) du = copysign(0.1 * u, du);
        u += du;
        if (s->n == 1 && u < 1 / FL[s->id[0]].Tc) u = (ug + 1 / FL[s->id[0]].Tc) / 2;
    }
    return 2;
}

/* ------------------------------------------------------------- flashes */
typedef struct { St st; double q, vl, vv, xl[NCX], xv[NCX]; } Fl;

/* one phase at T,P with the composition z; kind as in vol() */
static int single(const Sys *s, const double *z, double T, double P, int kind, Fl *o)
{
    Mp m;
    double v, pc, tc = tcmix(s, z, &pc);
    mp_set(&m, s, z, T);
    if (vol(&m, P, kind, &v)) return 1;
    props(s, z, &m, v, &o->st);
    o->st.P = P;
    o->vl = o->vv = v;
    for (int i = 0; i < s->n; i++) o->xl[i] = o->xv[i] = z[i];
    if (T > tc) o->q = P > pc ? 999 : 998;
    else o->q = v < 3.9514 * m.b ? -998 : 998;
    return 0;
}

static void combine(const Sys *s, double T, double P, double q, Fl *o)
{
    St l, v;
    state(s, o->xl, T, o->vl, &l);
    state(s, o->xv, T, o->vv, &v);
    o->q = q;
    o->st = l;
    o->st.P = P;
    o->st.h = l.h + q * (v.h - l.h);
    o->st.s = l.s + q * (v.s - l.s);
    o->st.e = l.e + q * (v.e - l.e);
    o->st.D = 1 / ((1 - q) / l.D + q / v.D);
    o->st.cv = o->st.cp = o->st.w = o->st.hjt = UNDEF;
}

/* two-phase flash at T,P (Rachford-Rice, successive substitution); K in/out */
static int rrflash(const Sys *s, const double *z, double T, double P, double *K, Fl *o, int strict)
{
    int n = s->n;
    double beta = 0.5, lpl[NCX], lpv[NCX];
    Mp ml, mv;
    for (int it = 0; it < 500; it++) {
        double kmin = 1e300, kmax = 0;
        for (int i = 0; i < n; i++) { if (K[i] < kmin) kmin = K[i]; if (K[i] > kmax) kmax = K[i]; }
        if (kmin >= 1 || kmax <= 1) return 2;
        double lo = 1 / (1 - kmax) + 1e-12, hi = 1 / (1 - kmin) - 1e-12;
        if (beta <= lo || beta >= hi) beta = (lo + hi) / 2;
        for (int j = 0; j < 100; j++) {
            double f = 0, df = 0;
            for (int i = 0; i < n; i++) {
                double d = 1 + beta * (K[i] - 1);
                f += z[i] * (K[i] - 1) / d;
                df -= z[i] * (K[i] - 1) * (K[i] - 1) / (d * d);
            }
            if (f > 0) lo = beta; else hi = beta;
            double nb = beta - f / df;
            if (nb <= lo || nb >= hi) nb = (lo + hi) / 2;
            if (fabs(nb - beta) < 1e-14) { beta = nb; break; }
            beta = nb;
        }
        double sl = 0, sv = 0, err = 0;
        for (int i = 0; i < n; i++) {
            o->xl[i] = z[i] / (1 + beta * (K[i] - 1));
            o->xv[i] = K[i] * o->xl[i];
            sl += o->xl[i]; sv += o->xv[i];
        }
        for (int i = 0; i < n; i++) { o->xl[i] /= sl; o->xv[i] /= sv; }
        mp_set(&ml, s, o->xl, T);
        mp_set(&mv, s, o->xv, T);
        if (vol(&ml, P, 1, &o->vl) || vol(&mv, P, 2, &o->vv)) return 2;
        lnphi(&ml, s, P, o->vl, lpl);
        lnphi(&mv, s, P, o->vv, lpv);
        for (int i = 0; i < n; i++) {
            double kn = exp(lpl[i] - lpv[i]);
            err += fabs(log(kn / K[i]));
            K[i] = kn;
        }
        if (err < 1e-11) break;
    }
    if (strict && (beta <= 0 || beta >= 1)) return 4;
    if (beta < 0) beta = 0;
    if (beta > 1) beta = 1;
    combine(s, T, P, beta, o);
    return 0;
}

/* TP flash. force: 0 full, 1 liquid, 2 vapour, 3 two-phase (mixture), 4 stable single phase */
static int tpflash(const Sys *s, const double *z, double T, double P, int force, Fl *o, double *Kw)
{
    if (T <= 0 || P <= 0) return 1;
    if (force == 1 || force == 2 || force == 4) return single(s, z, T, P, force == 4 ? 0 : force, o);
    if (s->n == 1) return single(s, z, T, P, 0, o);
    double Kb[NCX] = {0}, Kd[NCX] = {0}, pb = 0, pd = 0, xl[NCX], xv[NCX], vl, vv, K[NCX];
    if (force == 3 && Kw && Kw[0] > 0) return rrflash(s, z, T, P, Kw, o, 0);
    int rb = satT(s, z, T, 1, &pb, xl, xv, &vl, &vv, Kb);
    int rd = satT(s, z, T, 2, &pd, xl, xv, &vl, &vv, Kd);
    if (force == 0) {
        if (!rb && P >= pb) return single(s, z, T, P, 1, o);
        if (!rd && P <= pd) return single(s, z, T, P, 2, o);
        if (rb != rd) { /* beyond the end of one saturation line (near critical): try two phases */
            memcpy(K, rb ? Kd : Kb, sizeof K);
            if ((rb ? P > pd : P < pb) && !rrflash(s, z, T, P, K, o, 1)) return 0;
        }
        if (rb || rd) return single(s, z, T, P, 0, o);
    } else if (rb || rd) return 2;
    if (P > pb) P = pb;
    if (P < pd) P = pd;
    double f = pb > pd ? log(P / pb) / log(pd / pb) : 0;
    for (int i = 0; i < s->n; i++) K[i] = exp(log(Kb[i]) + f * (log(Kd[i]) - log(Kb[i])));
    int r = rrflash(s, z, T, P, K, o, 0);
    if (!r && Kw) memcpy(Kw, K, sizeof K);
    return r;
}

/* Illinois (regula falsi) root finder on a bracket */
typedef double (*Fn)(double, void *);
static int root(Fn f, void *c, double a, double b, double fa, double fb, double tol, double *r)
{
    int side = 0;
    if (fa == 0) { *r = a; return 0; }
    if (fb == 0) { *r = b; return 0; }
    if (!(fa * fb < 0)) return 1;
    for (int i = 0; i < 300; i++) {
        double m = (a * fb - b * fa) / (fb - fa);
        if (!(m > fmin(a, b) && m < fmax(a, b)) || i % 8 == 7) m = (a + b) / 2;
        double fm = f(m, c);
        if (fm != fm) return 2;
        if (fm == 0 || fabs(b - a) < tol) { *r = m; return 0; }
        if (fm * fb > 0) { b = m; fb = fm; if (side == -1) fa /= 2; side = -1; }
        else { a = m; fa = fm; if (side == 1) fb /= 2; side = 1; }
    }
    *r = (a + b) / 2;
    return 0;
}

typedef struct { const Sys *s; const double *z; double fix, tgt; int force, which, err; double K[NCX]; Fl o; } Ctx;
static double fT(double T, void *vc) /* given P (fix): h or s at T minus target */
{
    Ctx *c = vc;
    if (tpflash(c->s, c->z, T, c->fix, c->force, &c->o, c->K)) { c->err = 1; return NAN; }
    return (c->which ? c->o.st.s : c->o.st.h) - c->tgt;
}
static double fP(double lp, void *vc) /* given T (fix): target minus s at exp(lp) (s falls with p) */
{
    Ctx *c = vc;
    if (tpflash(c->s, c->z, c->fix, exp(lp), c->force, &c->o, c->K)) { c->err = 1; return NAN; }
    return c->tgt - c->o.st.s;
}

static int solve(Fn f, Ctx *c, double a, double b, double tol, double *x)
{
    double fa = f(a, c), fb = f(b, c);
    for (int i = 0; i < 8 && fa == fa && fb == fb && fa * fb > 0; i++) { /* widen outwards */
        if (f == fT) { if (fa > 0 && a > 20) fa = f(a = fmax(20, a * 0.7), c); else if (fb < 0) fb = f(b = b * 1.5, c); else break; }
        else { if (fa > 0) fa = f(a -= 2, c); else if (fb < 0) fb = f(b += 2, c); else break; }
    }
    if (fa != fa || fb != fb) return 2;
    if (root(f, c, a, b, fa, fb, tol, x)) return 3;
    c->err = 0;
    f(*x, c);
    return c->err ? 2 : 0;
}

/* P with h (which 0) or s (which 1) given */
static int flashP(const Sys *s, const double *z, double P, int which, double tgt, Fl *o)
{
    Ctx c = {.s = s, .z = z, .fix = P, .tgt = tgt, .force = s->n > 1 ? 0 : 4, .which = which};
    double tb, td, xl[NCX], xv[NCX], vl, vv, lo = 0.3 * tcmix(s, z, 0), hi = 1200, T;
    int sat = !satP(s, z, P, 1, &tb, xl, xv, &vl, &vv);
    St L1, V1;
    if (sat) state(s, z, tb, vl, &L1);
    if (sat && s->n > 1) sat = !satP(s, z, P, 2, &td, xl, xv, &vl, &vv);
    else td = tb;
    if (sat) {
        state(s, z, td, vv, &V1);
        double yl = which ? L1.s : L1.h, yv = which ? V1.s : V1.h;
        if (tgt < yl) { c.force = 1; hi = tb; }
        else if (tgt > yv) { c.force = 2; lo = td; }
        else if (s->n == 1) {
            double q = (tgt - yl) / (yv - yl);
            o->xl[0] = o->xv[0] = 1; o->vl = vl; o->vv = vv;
            combine(s, tb, P, q, o);
            return 0;
        } else { c.force = 3; lo = tb; hi = td; }
    }
    if (solve(fT, &c, lo, hi, 1e-9, &T)) return 2;
    *o = c.o;
    return 0;
}

/* T with s given (TSFLSH, kr = 1: the lower-density root where there are two) */
static int flashTS(const Sys *s, const double *z, double T, double tgt, Fl *o)
{
    Ctx c = {.s = s, .z = z, .fix = T, .tgt = tgt, .force = s->n > 1 ? 0 : 4, .which = 1};
    double pb = 0, pd = 0, xl[NCX], xv[NCX], vl, vv, lo = log(1e-3), hi = log(2e5), lp, K[NCX] = {0};
    int sat = !satT(s, z, T, 1, &pb, xl, xv, &vl, &vv, K);
    St L1, V1;
    if (sat) state(s, z, T, vl, &L1);
    K[0] = 0;
    if (sat && s->n > 1) sat = !satT(s, z, T, 2, &pd, xl, xv, &vl, &vv, K);
    else pd = pb;
    if (sat) {
        state(s, z, T, vv, &V1);
        if (tgt >= V1.s) { c.force = 2; hi = log(pd); }
        else if (tgt <= L1.s) { c.force = 1; lo = log(pb); }
        else if (s->n == 1) {
            o->xl[0] = o->xv[0] = 1; o->vl = vl; o->vv = vv;
            combine(s, T, pb, (tgt - L1.s) / (V1.s - L1.s), o);
            return 0;
        } else { c.force = 3; lo = log(pd); hi = log(pb); }
    }
    if (solve(fP, &c, lo, hi, 1e-12, &lp)) return 2;
    *o = c.o;
    return 0;
}

/* ------------------------------------------------- composition handling */
typedef struct { Sys s; double z[NCX]; int map[NCX]; } Red;

/* the loaded system restricted to the components present in the caller's x */
static int reduce(const double *x, Red *r)
{
    double sum = 0, xe[NCX];
    if (L.n < 1) return 1;
    if (L.n == 1) xe[0] = 1;
    else {
        for (int i = 0; i < L.n; i++) { xe[i] = x && x[i] > 0 ? x[i] : 0; sum += xe[i]; }
        if (!(sum > 0)) memcpy(xe, xdef, sizeof xe), sum = 1;
        for (int i = 0; i < L.n; i++) xe[i] /= sum;
    }
    r->s.n = 0; r->s.h0 = L.h0; r->s.s0 = L.s0;
    for (int i = 0; i < L.n; i++)
        if (xe[i] > 0) { r->map[r->s.n] = i; r->z[r->s.n] = xe[i]; r->s.id[r->s.n++] = L.id[i]; }
    return r->s.n ? 0 : 1;
}
static void expand(const Red *r, const double *xr, double *out)
{
    if (!out) return;
    for (int i = 0; i < L.n; i++) out[i] = 0;
    for (int j = 0; j < r->s.n; j++) out[r->map[j]] = xr[j];
}

/* per-fluid reference offsets: h = s = 0 for the saturated liquid at -40 C */
static void ensure_ref(int k)
{
    if (fref[k]) return;
    Sys p = {1, {k}, 0, 0};
    double one = 1, P, vl, vv;
    St st;
    fref[k] = 1;
    if (satT1(&p, 233.15, &P, &vl, &vv)) return;
    state(&p, &one, 233.15, vl, &st);
    fh[k] = -st.h;
    fs[k] = -st.s;
}

static int find_fluid(const char *nm)
{
    char key[80];
    if (strlen(nm) > 70) return -1;
    strcpy(key, " "); strcat(key, nm); strcat(key, " ");
    for (int i = 0; i < NFL; i++) if (strstr(FL[i].names, key)) return i;
    return -1;
}

/* bare upper-case name of a file token: no folder, no .FLD/.MIX, no hyphens or blanks */
static void bare(const char *tok, size_t len, char *out)
{
    size_t st = 0, k = 0;
    for (size_t i = 0; i < len; i++) if (tok[i] == '\\' || tok[i] == '/' || tok[i] == ':') st = i + 1;
    for (size_t i = st; i < len && k < 70; i++)
        if (tok[i] != '-' && !isspace((unsigned char)tok[i])) out[k++] = toupper((unsigned char)tok[i]);
    out[k] = 0;
    char *dot = strrchr(out, '.');
    if (dot && (!strcmp(dot, ".FLD") || !strcmp(dot, ".MIX"))) *dot = 0;
}

static int load_blend(const char *nm, double *xout)
{
    for (int b = 0; b < NBL; b++) {
        if (strcmp(BL[b].name, nm)) continue;
        double sum = 0;
        L.n = BL[b].n; L.h0 = L.s0 = 0;
        for (int i = 0; i < L.n; i++) {
            L.id[i] = find_fluid(BL[b].comp[i]);
            xdef[i] = BL[b].mass[i] / FL[L.id[i]].M;
            sum += xdef[i];
        }
        for (int i = 0; i < L.n; i++) { xdef[i] /= sum; ensure_ref(L.id[i]); xout[i] = xdef[i]; }
        return 0;
    }
    return 1;
}

/* loads a '|' separated list of fluid files; max < 0: any count */
static int load_list(const char *list, int max, char *herr)
{
    Sys t = {0};
    char nm[80];
    const char *p = list;
    while (p && *p && (max < 0 || t.n < max)) {
        size_t len = strcspn(p, "|");
        bare(p, len, nm);
        p += len + (p[len] ? 1 : 0);
        if (!*nm) continue;
        int k = find_fluid(nm);
        if (k < 0 || t.n >= NCX) { msg(herr, "[SETUP error 101] fluid file not found"); return 101; }
        t.id[t.n++] = k;
    }
    if (t.n < 1 || (max > 0 && t.n < max)) { msg(herr, "[SETUP error 101] fewer fluid files than nc"); return 101; }
    L = t;
    for (int i = 0; i < L.n; i++) { xdef[i] = 1.0 / L.n; ensure_ref(L.id[i]); }
    return 0;
}

/* ------------------------------------------------------------- exports */
void SETPATHdll(char *hpath, void *ln) { (void)hpath; (void)ln; }

void SETUPdll(int *nc, char *hfld, char *hfmix, char *hrf, int *ierr, char *herr, void *l1, void *l2, void *l3, void *l4)
{
    (void)hfmix; (void)hrf; (void)l1; (void)l2; (void)l3; (void)l4;
    if (*nc < 1 || *nc > NCX) { *ierr = 113; msg(herr, "[SETUP error 113] nc outside of bounds"); return; }
    *ierr = load_list(hfld, *nc, herr);
}

void SETFLUIDSdll(char *hfld, int *ierr, void *ln)
{
    (void)ln;
    *ierr = load_list(hfld, -1, 0);
}

void SETMIXTUREdll(char *hmxnme, double *x, int *ierr, void *ln)
{
    char nm[80];
    (void)ln;
    bare(hmxnme, strlen(hmxnme), nm);
    *ierr = load_blend(nm, x) ? 101 : 0;
}

void SETREFdll(char *hrf, int *ixflag, double *x0, double *h0, double *s0, double *t0, double *p0, int *ierr, char *herr, void *l1, void *l2)
{
    Red r;
    double P = 0, xl[NCX], xv[NCX], vl, vv;
    St st;
    (void)hrf; (void)h0; (void)s0; (void)t0; (void)p0; (void)l1; (void)l2;
    *ierr = 0;
    L.h0 = L.s0 = 0;
    if (*ixflag != 2 || reduce(x0, &r) || r.s.n < 2) return;
    r.s.h0 = r.s.s0 = 0;
    if (satT(&r.s, r.z, 233.15, 1, &P, xl, xv, &vl, &vv, 0)) {
        *ierr = 22; msg(herr, "[SETREF error 22] reference state not found");
        return;
    }
    state(&r.s, r.z, 233.15, vl, &st);
    L.h0 = -st.h;
    L.s0 = -st.s;
}

void SATSPLNdll(double *x, int *ierr, char *herr, void *ln) { (void)x; (void)herr; (void)ln; *ierr = 0; }

void WMOLdll(double *x, double *wm)
{
    Red r;
    *wm = 0;
    if (reduce(x, &r)) return;
    for (int i = 0; i < r.s.n; i++) *wm += r.z[i] * FL[r.s.id[i]].M;
}

void XMASSdll(double *xmol, double *xkg, double *wmix)
{
    WMOLdll(xmol, wmix);
    for (int i = 0; i < L.n; i++) xkg[i] = *wmix > 0 ? xmol[i] * FL[L.id[i]].M / *wmix : 0;
    if (L.n == 1) xkg[0] = 1;
}

void CRITPdll(double *x, double *tc, double *pc, double *dc, int *ierr, char *herr, void *ln)
{
    Red r;
    (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    double b = 0, c = 0;
    *tc = tcmix(&r.s, r.z, pc);
    for (int i = 0; i < r.s.n; i++) { b += r.z[i] * fb(r.s.id[i]); c += r.z[i] * fc(r.s.id[i]); }
    *dc = 1 / (3.9514 * b - c);
    *ierr = 0;
}

static void sat_out(int rc, const Red *r, const double *xl, const double *xv, double vl, double vv, double *Dl, double *Dv,
                    double *xliq, double *xvap, int *ierr, char *herr, const char *what)
{
    Mp m;
    if (rc) {
        *ierr = rc != 1 ? 248 : what[0] == 'T' ? 121 : 141;
        msg(herr, rc != 1 ? "[SAT error 248] saturation iteration did not converge"
                  : what[0] == 'T' ? "[SATT error 121] temperature above the critical point (or not positive)"
                                   : "[SATP error 141] pressure above the critical point (or not positive)");
        return;
    }
    *ierr = 0;
    mp_set(&m, &r->s, xl, 300); *Dl = 1 / (vl - m.c);
    mp_set(&m, &r->s, xv, 300); *Dv = 1 / (vv - m.c);
    expand(r, xl, xliq);
    expand(r, xv, xvap);
}

void SATTdll(double *t, double *x, int *kph, double *p, double *Dl, double *Dv, double *xliq, double *xvap, int *ierr, char *herr, void *ln)
{
    Red r;
    double xl[NCX], xv[NCX], vl = 0, vv = 0, P = 0;
    (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    int rc = satT(&r.s, r.z, *t, *kph == 2 ? 2 : 1, &P, xl, xv, &vl, &vv, 0);
    if (!rc) *p = P;
    sat_out(rc, &r, xl, xv, vl, vv, Dl, Dv, xliq, xvap, ierr, herr, "T");
}

void SATPdll(double *p, double *x, int *kph, double *t, double *Dl, double *Dv, double *xliq, double *xvap, int *ierr, char *herr, void *ln)
{
    Red r;
    double xl[NCX], xv[NCX], vl = 0, vv = 0, T = 0;
    (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    int rc = satP(&r.s, r.z, *p, *kph == 2 ? 2 : 1, &T, xl, xv, &vl, &vv);
    if (!rc) *t = T;
    sat_out(rc, &r, xl, xv, vl, vv, Dl, Dv, xliq, xvap, ierr, herr, "P");
}

/* state at T and (true) density D */
static int tdstate(double T, double D, double *x, St *o)
{
    Red r;
    Mp m;
    if (reduce(x, &r) || T <= 0) return 1;
    mp_set(&m, &r.s, r.z, T);
    props(&r.s, r.z, &m, (D > 0 ? 1 / D : 1e12) + m.c, o);
    return 0;
}

void ENTHALdll(double *t, double *D, double *x, double *h)
{
    St o;
    if (!tdstate(*t, *D, x, &o)) *h = o.h;
}

void ENTROdll(double *t, double *D, double *x, double *s)
{
    St o;
    if (!tdstate(*t, *D, x, &o)) *s = o.s;
}

void THERMdll(double *t, double *D, double *x, double *p, double *e, double *h, double *s, double *cv, double *cp, double *w, double *hjt)
{
    St o;
    if (tdstate(*t, *D, x, &o)) return;
    *p = o.P; *e = o.e; *h = o.h; *s = o.s; *cv = o.cv; *cp = o.cp; *w = o.w; *hjt = o.hjt;
}

void TPRHOdll(double *t, double *p, double *x, int *kph, int *kguess, double *D, int *ierr, char *herr, void *ln)
{
    Red r;
    Mp m;
    double v;
    (void)kguess; (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    mp_set(&m, &r.s, r.z, *t);
    if (*t <= 0 || *p <= 0 || vol(&m, *p, *kph == 1 ? 1 : 2, &v)) { *ierr = 201; msg(herr, "[TPRHO error 201] no density root"); return; }
    *D = 1 / (v - m.c);
    *ierr = 0;
}

static void flash_out(int rc, const Red *r, Fl *o, double *D, double *Dl, double *Dv, double *xliq, double *xvap,
                      double *q, double *e, double *cv, double *cp, double *w, int *ierr, char *herr)
{
    Mp m;
    if (rc) { *ierr = 226; msg(herr, "[FLSH error 226] flash iteration did not converge"); return; }
    *ierr = 0;
    *D = o->st.D;
    mp_set(&m, &r->s, o->xl, o->st.T); *Dl = 1 / (o->vl - m.c);
    mp_set(&m, &r->s, o->xv, o->st.T); *Dv = 1 / (o->vv - m.c);
    expand(r, o->xl, xliq);
    expand(r, o->xv, xvap);
    *q = o->q; *e = o->st.e; *cv = o->st.cv; *cp = o->st.cp; *w = o->st.w;
}

void TPFLSHdll(double *t, double *p, double *x, double *D, double *Dl, double *Dv, double *xliq, double *xvap, double *q,
               double *e, double *h, double *s, double *cv, double *cp, double *w, int *ierr, char *herr, void *ln)
{
    Red r;
    Fl o;
    (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    int rc = tpflash(&r.s, r.z, *t, *p, 0, &o, 0);
    flash_out(rc, &r, &o, D, Dl, Dv, xliq, xvap, q, e, cv, cp, w, ierr, herr);
    if (!rc) { *h = o.st.h; *s = o.st.s; }
}

void PHFLSHdll(double *p, double *h, double *x, double *t, double *D, double *Dl, double *Dv, double *xliq, double *xvap,
               double *q, double *e, double *s, double *cv, double *cp, double *w, int *ierr, char *herr, void *ln)
{
    Red r;
    Fl o;
    (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    int rc = *p > 0 ? flashP(&r.s, r.z, *p, 0, *h, &o) : 1;
    flash_out(rc, &r, &o, D, Dl, Dv, xliq, xvap, q, e, cv, cp, w, ierr, herr);
    if (!rc) { *t = o.st.T; *s = o.st.s; }
}

void PSFLSHdll(double *p, double *s, double *x, double *t, double *D, double *Dl, double *Dv, double *xliq, double *xvap,
               double *q, double *e, double *h, double *cv, double *cp, double *w, int *ierr, char *herr, void *ln)
{
    Red r;
    Fl o;
    (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    int rc = *p > 0 ? flashP(&r.s, r.z, *p, 1, *s, &o) : 1;
    flash_out(rc, &r, &o, D, Dl, Dv, xliq, xvap, q, e, cv, cp, w, ierr, herr);
    if (!rc) { *t = o.st.T; *h = o.st.h; }
}

void TSFLSHdll(double *t, double *s, double *x, int *kr, double *p, double *D, double *Dl, double *Dv, double *xliq,
               double *xvap, double *q, double *e, double *h, double *cv, double *cp, double *w, int *ierr, char *herr, void *ln)
{
    Red r;
    Fl o;
    (void)kr; (void)ln;
    if (reduce(x, &r)) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    int rc = *t > 0 ? flashTS(&r.s, r.z, *t, *s, &o) : 1;
    if (!rc) *p = o.st.P; /* before e: 004 passes the same variable for p and e */
    flash_out(rc, &r, &o, D, Dl, Dv, xliq, xvap, q, e, cv, cp, w, ierr, herr);
    if (!rc) *h = o.st.h;
}

/* ------------------------------------------ fluid information and limits */
static int comp(int *icomp) { return *icomp >= 1 && *icomp <= L.n ? L.id[*icomp - 1] : L.n ? L.id[0] : 0; }

void INFOdll(int *icomp, double *wmm, double *ttrp, double *tnbpt, double *tc, double *pc, double *dc, double *zc,
             double *acf, double *dip, double *rgas)
{
    int k = comp(icomp);
    Sys p = {1, {k}, 0, 0};
    double one = 1, T = 0, xl, xv, vl, vv;
    *wmm = FL[k].M; *ttrp = FL[k].ttrp; *tc = FL[k].Tc; *pc = FL[k].Pc; *acf = FL[k].w; *dip = FL[k].dip; *rgas = RG;
    *dc = 1 / (3.9514 * fb(k) - fc(k));
    *zc = *pc / (*dc * RG * *tc);
    *tnbpt = satP(&p, &one, PREF, 1, &T, &xl, &xv, &vl, &vv) ? 0 : T;
}

void LIMITKdll(char *htyp, int *icomp, double *t, double *D, double *p, double *tmin, double *tmax, double *dmax,
               double *pmax, int *ierr, char *herr, void *l1, void *l2)
{
    int k = comp(icomp);
    (void)htyp; (void)l1; (void)l2;
    *tmin = FL[k].ttrp; *tmax = 1000; *pmax = 10 * FL[k].Pc;
    *dmax = 1 / (fb(k) * 1.05 - fc(k)); /* close to the covolume of the cubic */
    *ierr = 0;
    if (*t < *tmin || *t > *tmax) { *ierr = -1; msg(herr, "[LIMITK warning -1] temperature out of range"); }
    else if (*D > *dmax) { *ierr = -2; msg(herr, "[LIMITK warning -2] density above limit"); }
    else if (*p > *pmax) { *ierr = -4; msg(herr, "[LIMITK warning -4] pressure above limit"); }
}

/* ------------------------------------------------- transport properties */
/* corresponding states on a pseudo-pure fluid (molar averages): dilute-gas viscosity after Chung
   et al., dense-fluid excess after Jossi-Stiel-Thodos; conductivity by the modified Eucken rule
   plus the Stiel-Thodos density excess. eta in uPa s, tcx in W/(m K). */
void TRNPRPdll(double *t, double *D, double *x, double *eta, double *tcx, int *ierr, char *herr, void *ln)
{
    Red r;
    double Tc = 0, Pc = 0, M = 0, w = 0, dip = 0, cp0 = 0, T = *t;
    (void)ln;
    if (reduce(x, &r) || T <= 0) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    for (int i = 0; i < r.s.n; i++) {
        const Fluid *F = &FL[r.s.id[i]];
        Tc += r.z[i] * F->Tc; Pc += r.z[i] * F->Pc; M += r.z[i] * F->M; w += r.z[i] * F->w; dip += r.z[i] * F->dip;
        cp0 += r.z[i] * (F->cp300 + F->cp1 * (T - 300));
    }
    double zc = 0.29056 - 0.08775 * w, vc = zc * RG * Tc / Pc, ts = 1.2593 * T / Tc;
    double om = 1.16145 * pow(ts, -0.14874) + 0.52487 * exp(-0.77320 * ts) + 2.16178 * exp(-2.43787 * ts);
    double mur = 131.3 * dip / sqrt(vc * 1000 * Tc), fcr = 1 - 0.2756 * w + 0.059035 * pow(mur, 4);
    double eta0 = 4.0785 * fcr * sqrt(M * T) / (pow(vc * 1000, 2.0 / 3) * om); /* uPa s */
    double rr = *D > 0 ? *D * vc : 0, xi = pow(Tc, 1.0 / 6) / sqrt(M) * pow(Pc / 101.325, -2.0 / 3);
    double pl = 0.1023 + rr * (0.023364 + rr * (0.058533 + rr * (-0.040758 + rr * 0.0093324)));
    *eta = eta0 + 1000 * (pow(pl, 4) - 1e-4) / xi;
    double lam0 = eta0 * 1e-6 * (1.32 * (cp0 - RG) + 1.77 * RG) / (M / 1000);
    double gam = 210 * pow(Tc * M * M * M / pow(Pc / 100, 4), 1.0 / 6), ex;
    if (rr < 0.5) ex = 1.22e-2 * (exp(0.535 * rr) - 1);
    else if (rr < 2) ex = 1.14e-2 * (exp(0.67 * rr) - 1.069);
    else ex = 2.60e-3 * (exp(1.155 * rr) + 2.016);
    *tcx = lam0 + ex / (gam * pow(zc, 5));
    *ierr = 0;
}

/* surface tension (N/m) by the Brock-Bird / Curl-Pitzer corresponding-states rule, mole-averaged */
void SURFTdll(double *t, double *D, double *x, double *sigma, int *ierr, char *herr, void *ln)
{
    Red r;
    (void)D; (void)ln;
    if (reduce(x, &r) || *t <= 0) { *ierr = 1; msg(herr, "no fluid loaded"); return; }
    *sigma = 0;
    for (int i = 0; i < r.s.n; i++) {
        const Fluid *F = &FL[r.s.id[i]];
        double tr = *t / F->Tc, pc = F->Pc / 100;
        if (tr >= 1) continue;
        *sigma += r.z[i] * 1e-3 * pow(pc, 2.0 / 3) * cbrt(F->Tc) * (1.86 + 1.18 * F->w) / 19.05 *
                  pow((3.75 + 0.91 * F->w) / (0.291 - 0.08 * F->w), 2.0 / 3) * pow(1 - tr, 11.0 / 9);
    }
    *ierr = 0;
}
