/* Stand-in for user32's GetAsyncKeyState on Linux: reports whether a key is down on the X
 * display the program runs on ($DISPLAY). Mono reaches it through the <dllmap> of user32 in the
 * program's config. Only the virtual-key codes that a player can pick in Settings are known:
 * letters, digits, arrows, space, enter, shift, control, alt, escape, tab, backspace, the
 * editing keys, the numeric keypad and the function keys. */
#include <X11/Xlib.h>
#include <X11/keysym.h>

static Display *display;

/* The X keysyms of a Windows virtual-key code, ended by NoSymbol. */
static void keysyms_of(int vkey, KeySym out[3])
{
    out[0] = out[1] = out[2] = NoSymbol;
    if (vkey >= 'A' && vkey <= 'Z') out[0] = XK_a + (vkey - 'A');
    else if (vkey >= '0' && vkey <= '9') out[0] = XK_0 + (vkey - '0');
    else if (vkey >= 0x60 && vkey <= 0x69) { out[0] = XK_KP_0 + (vkey - 0x60); }
    else if (vkey >= 0x70 && vkey <= 0x87) out[0] = XK_F1 + (vkey - 0x70);
    else switch (vkey) {
        case 0x08: out[0] = XK_BackSpace; break;
        case 0x09: out[0] = XK_Tab; break;
        case 0x0D: out[0] = XK_Return; out[1] = XK_KP_Enter; break;
        case 0x10: out[0] = XK_Shift_L; out[1] = XK_Shift_R; break;
        case 0x11: out[0] = XK_Control_L; out[1] = XK_Control_R; break;
        case 0x12: out[0] = XK_Alt_L; out[1] = XK_Alt_R; break;
        case 0x1B: out[0] = XK_Escape; break;
        case 0x20: out[0] = XK_space; break;
        case 0x21: out[0] = XK_Prior; break;
        case 0x22: out[0] = XK_Next; break;
        case 0x23: out[0] = XK_End; break;
        case 0x24: out[0] = XK_Home; break;
        case 0x25: out[0] = XK_Left; break;
        case 0x26: out[0] = XK_Up; break;
        case 0x27: out[0] = XK_Right; break;
        case 0x28: out[0] = XK_Down; break;
        case 0x2D: out[0] = XK_Insert; break;
        case 0x2E: out[0] = XK_Delete; break;
        case 0x6A: out[0] = XK_KP_Multiply; break;
        case 0x6B: out[0] = XK_KP_Add; break;
        case 0x6D: out[0] = XK_KP_Subtract; break;
        case 0x6E: out[0] = XK_KP_Decimal; break;
        case 0x6F: out[0] = XK_KP_Divide; break;
        case 0xA0: out[0] = XK_Shift_L; break;
        case 0xA1: out[0] = XK_Shift_R; break;
        case 0xA2: out[0] = XK_Control_L; break;
        case 0xA3: out[0] = XK_Control_R; break;
    }
}

/* The high bit (as a 16-bit value, sign-extended) when the key is down, else 0. */
int GetAsyncKeyState(int vkey)
{
    char keys[32];
    KeySym syms[3];
    int i;
    if (!display && !(display = XOpenDisplay(NULL))) return 0;
    XQueryKeymap(display, keys);
    keysyms_of(vkey, syms);
    for (i = 0; i < 3 && syms[i] != NoSymbol; i++) {
        KeyCode code = XKeysymToKeycode(display, syms[i]);
        if (code && (keys[code / 8] & (1 << (code % 8)))) return (short)0x8000;
    }
    return 0;
}
